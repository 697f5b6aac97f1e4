''' <summary>
''' One field of the host's database, as ActFields holds it: its real name (such as
''' TBL_CONTACT.FULLNAME) and the name the user sees.
''' </summary>
Public Class ActField
    Public RealName As String = ""
    Public DisplayName As String = ""
End Class
