' Validates an XML file against a schema file and returns a text report. XMLDSX reads the whole
' document through a validating reader, ValidationCallBack appends each problem to the shared txt
' field, and XMLDSX adds a pass message only when nothing was appended.
Imports System.Xml.Schema
Imports System.XML
Public Class Chekxml

    ''' <summary>
    ''' Report buffer shared by both methods; each XMLDSX call resets it.
    ''' </summary>
    Private txt As String

    Function XMLDSX(ByVal strXMLFileName As String, ByVal strDTDFileName As String) As String
        Dim objReader As New XmlTextReader(strXMLFileName)
        Dim objReadOnly As XmlValidatingReader
        Dim Collect As New XmlSchemaCollection()
        objReadOnly = New XmlValidatingReader(objReader)


        Try

            '定义错误初始值
            txt = ""

            '将XML文件指向DTD文件
            Collect.Add(Nothing, strDTDFileName)
            objReadOnly.ValidationType = ValidationType.Schema
            objReadOnly.Schemas.Add(Collect)

            'Event handler notifies of validation errors.
            AddHandler objReadOnly.ValidationEventHandler, AddressOf ValidationCallBack
            'With XmlValidatingReader, you must "use" the data to cause validation.
            Do While objReadOnly.Read()
            Loop

            ' Still empty after the full read means the callback never fired.
            If txt = "" Then
                txt = txt & "***检测通过！***"
                txt = txt & vbNewLine
                CHECKXML = False
            End If

        Catch e As Exception

            ' Any exception, such as an unreadable file, replaces the whole report with its
            ' message and source.
            txt = e.Message & ":" & e.Source
        Finally
            objReadOnly.Close()
            objReader.Close()
        End Try

        Return txt

    End Function

    Sub ValidationCallBack(ByVal sender As Object, ByVal args As ValidationEventArgs)

        txt = txt & "***检测错误***"
        txt = txt & vbNewLine

        ' The {0} text is appended literally, because no formatting call is applied.
        txt = txt & "Severity:{0} " & args.Severity
        txt = txt & vbNewLine

        txt = txt & "Message:{0} " & args.Message
        txt = txt & vbNewLine
        txt = txt & "***检测错误：请检查工程文件！***"

        CHECKXML = True

    End Sub


End Class
