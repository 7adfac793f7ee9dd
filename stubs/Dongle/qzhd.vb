' Stand-in for qzhd.dll, the driver of the dongle (加密狗): answers as a machine with no dongle (none found, no module
' rights, no dongle number, no network dongle server). Only a test's own call sets Present.
Public Class qzhd
    ''' <summary>Set only by a test: True answers as a plugged-in dongle with module rights (and still no number).</summary>
    Public Shared Present As Boolean = False

    Private Shared Function Jg() As Byte
        Return If(Present, CByte(1), CByte(0))
    End Function

    ''' <summary>1 when a dongle is found, else 0.</summary>
    Public Shared Function f1() As Byte
        Return Jg()
    End Function
    Public Shared Function f16() As Byte
        Return Jg()
    End Function
    Public Shared Function f13(ByVal s1() As Byte, ByVal i1 As Integer) As Byte
        Return Jg()
    End Function
    ''' <summary>1 when the dongle holds the rights of module (i1, i2), else 0.</summary>
    Public Shared Function f5(ByVal i1 As Integer, ByVal i2 As Integer) As Byte
        Return Jg()
    End Function
    ''' <summary>Reads the dongle number into AResult: there is none, so AResult is "". 1 when a dongle answered, else 0.</summary>
    Public Shared Function f26(ByVal i1 As Integer, ByRef AResult As String) As Byte
        AResult = ""
        Return Jg()
    End Function
    Public Shared Function f20(ByVal s1() As Byte) As Byte
        Return Jg()
    End Function
    Public Shared Function f7(ByVal i1 As Integer) As String
        Return ""
    End Function
    Public Shared Function f23() As Boolean
        Return Present
    End Function

    ''' <summary>1 when a dongle is found, else 0.</summary>
    Public Shared Function SearchDog() As Integer
        Return Jg()
    End Function
    ''' <summary>1 when a dongle is there and holds module (i1, i2), else 0.</summary>
    Public Shared Function JudgeDogExist(ByVal i1 As Integer, ByVal i2 As Integer) As Integer
        Return Jg()
    End Function
    ''' <summary>Chooses the dongle to search for by its number.</summary>
    Public Shared Function SetDogCodeByAddr(ByVal s1() As Byte) As Integer
        Return Jg()
    End Function
    ''' <summary>Connects to a network dongle server: there is none, so always 0.</summary>
    Public Shared Function SetDogCodeByNet(ByVal s1() As Byte, ByVal i1 As Integer) As Integer
        Return 0
    End Function
    Public Shared Function ReadDogId(ByVal i1 As Integer, ByRef AResult As String) As Integer
        Return f26(i1, AResult)
    End Function
    Public Shared Function ReadData(ByVal i1 As Integer, ByRef AResult As String) As Integer
        Return f26(i1, AResult)
    End Function
    Public Shared Function DogcodeProcess(ByVal i1 As Integer, ByRef AResult As String) As Integer
        Return f26(i1, AResult)
    End Function
    Public Shared Function GetEncStringContent(ByVal i1 As Integer, ByRef AResult As String) As Integer
        Return f26(i1, AResult)
    End Function
    Public Shared Function FGetMacID(ByVal i1 As Integer, ByRef AResult As String) As Integer
        Return f26(i1, AResult)
    End Function
    Public Shared Function GetDogAddress(ByVal i1 As Integer, ByRef AResult As String) As Integer
        Return f26(i1, AResult)
    End Function
End Class

''' <summary>qzhd.dll's GetDogAddress as the code calls it, without a class name.</summary>
Public Module qzhdModule
    Public Function GetDogAddress(ByVal i1 As Integer, ByRef AResult As String) As Integer
        Return qzhd.GetDogAddress(i1, AResult)
    End Function
End Module
