Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' One dialysis booking (a row of DIAL_BOOKING), with the name of the machine it is booked on.
    ''' </summary>
    Public Class DialAppoinment
        Public Property DBN_SLNO As Long
        Public Property PT_NO As String
        Public Property DBC_PTNAME As String
        Public Property DBC_PTADD1 As String
        Public Property DBC_PTMOBILE As String
        Public Property DBC_RDNOTES As String
        Public Property EQ_NAME As String
        Public Property DBD_BOOKDATE As DateTime
        Public Property DBD_BOOKFRMTIME As DateTime
        Public Property DBD_BOOKTOTIME As DateTime
        Public Property DBC_REMARKS As String
        Public Property DBC_BOOKCANCEL As Char
        Public Property UserCode As String
    End Class
End Namespace
