' Stand-in for the outside helper library GeneralHelper_VbNet, which is not part of this
' repository: only the two StringHelper members that GovAMI_Shared's MessageHelper calls.
Public Class StringHelper

    ''' <summary>
    ''' True when text is Nothing or empty, or when text (trimmed first where trim is True) equals
    ''' blankValue.
    ''' </summary>
    Public Shared Function IsBlank(ByVal text As String, ByVal blankValue As String, ByVal trim As Boolean) As Boolean
        If String.IsNullOrEmpty(text) Then Return True
        If trim Then text = TrimSpace(text)
        Return text = blankValue
    End Function

    ''' <summary>
    ''' Text without leading and trailing white space; "" for Nothing.
    ''' </summary>
    Public Shared Function TrimSpace(ByVal text As String) As String
        If text Is Nothing Then Return ""
        Return text.Trim()
    End Function

End Class
