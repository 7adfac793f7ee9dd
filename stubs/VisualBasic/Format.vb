' Stand-in for Microsoft.VisualBasic's Strings.Format as the .NET Framework runs it: a numeric string is formatted as the
' number it holds (Format("14.28", "0.00") gives "14.28"); Mono's runtime gives the pattern itself ("0.00"). The program
' formats FormatNumber's text this way (Format(FormatNumber(…), "0.00")). Unqualified Format calls in the program find
' this module first; everything else is handed to Strings.Format.
Public Module VBFormat
    Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        Dim d As Double
        If TypeOf Expression Is String AndAlso Style <> "" AndAlso Double.TryParse(CStr(Expression), Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d) Then Expression = d
        Return Microsoft.VisualBasic.Strings.Format(Expression, Style)
    End Function
End Module
