' Stand-in for the WizInt and PhoneRes resource DLLs (and the stdole picture type they name):
' GetString returns the default text that the caller writes after its #nnnnn# id.
Namespace WizInt
    Public Enum LocMode
        Normal = 0
    End Enum

    Public Class Localizer
        Public Function GetString(ByRef sRef As String) As String
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(sRef, "^#\d+#(.*)$", Text.RegularExpressions.RegexOptions.Singleline)
            If m.Success Then Return m.Groups(1).Value
            Return sRef
        End Function
    End Class
End Namespace

Namespace PhoneRes
    Public Class Localizer
        Inherits WizInt.Localizer
    End Class
End Namespace

Namespace stdole
    Public Class StdPicture
    End Class
End Namespace
