' Stand-in for the VB6 compatibility library's Format, which is not on this machine.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module FormatFunctions
        ' Formats as VB6 did: in a date style, m is the month, but right after an hour the minute.
        Public Function Format(ByVal Expression As Object, ByVal Style As String) As String
            If TypeOf Expression Is Date Then
                Style = Regex.Replace(Style, "(?<!h:?m?)m", "M")
            End If
            Return Strings.Format(Expression, Style)
        End Function
    End Module

End Namespace
