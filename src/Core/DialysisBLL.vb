Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql
Imports System.Configuration

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Reads and cancels dialysis bookings in the database named by the CAS connection string.
    ''' </summary>
    Public Class DialysisBLL

        ''' <summary>
        ''' Opens a new connection from the "CAS" connection string on every call and hands
        ''' ownership to the caller; both public methods below dispose it through Using, so no
        ''' connection outlives one request.
        ''' </summary>
        Private Function OpenConnection() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>
        ''' Loads one booking by serial together with its machine name. Because the join is inner, a
        ''' booking whose EQ_CODE has no EQUIPMENT row gives no row, just as an unknown serial does.
        ''' </summary>
        Public Function GetAppoinmentDTO(ByVal AppSerial As Long) As DialAppoinment
            Using connection As NpgsqlConnection = OpenConnection(),
                  command As New NpgsqlCommand("SELECT B.*, E.EQ_NAME FROM DIAL_BOOKING B JOIN EQUIPMENT E ON E.EQ_CODE = B.EQ_CODE WHERE B.DBN_SLNO = @SLNO", connection)
                ' The serial goes in as a parameter, so it never becomes part of the SQL text.
                command.Parameters.AddWithValue("SLNO", AppSerial)
                Using reader As NpgsqlDataReader = command.ExecuteReader()
                    ' No row means the serial matched nothing. The exception text, such as "No
                    ' appointment with serial 0.", is what the tests expect the page to show.
                    If Not reader.Read() Then
                        ' The text columns go through ToString below, but the serial, dates, times
                        ' and cancel flag are assigned as they are. A NULL in one of those fails
                        ' the conversion instead of coming back blank.
                        Throw New ApplicationException("No appointment with serial " & AppSerial & ".")
                    End If
                    ' ToString turns a NULL into an empty string.
                    Return New DialAppoinment With {
                        .DBN_SLNO = reader("DBN_SLNO"),
                        .PT_NO = reader("PT_NO").ToString(),
                        .DBC_PTNAME = reader("DBC_PTNAME").ToString(),
                        .DBC_PTADD1 = reader("DBC_PTADD1").ToString(),
                        .DBC_PTMOBILE = reader("DBC_PTMOBILE").ToString(),
                        .DBC_RDNOTES = reader("DBC_RDNOTES").ToString(),
                        .EQ_NAME = reader("EQ_NAME").ToString(),
                        .DBD_BOOKDATE = reader("DBD_BOOKDATE"),
                        .DBD_BOOKFRMTIME = reader("DBD_BOOKFRMTIME"),
                        .DBD_BOOKTOTIME = reader("DBD_BOOKTOTIME"),
                        .DBC_REMARKS = reader("DBC_REMARKS").ToString(),
                        .DBC_BOOKCANCEL = reader("DBC_BOOKCANCEL")}
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Cancelling is just an update of flag, remark and user. An unknown serial changes nothing
        ''' and returns False rather than throwing, and an already-cancelled booking is simply
        ''' overwritten.
        ''' </summary>
        Public Function CancelAppoinmentShedule(ByVal Appointment As DialAppoinment) As Boolean
            Using connection As NpgsqlConnection = OpenConnection(),
                  command As New NpgsqlCommand("UPDATE DIAL_BOOKING SET DBC_BOOKCANCEL = @CANCEL, DBC_REMARKS = @REMARKS, DBC_CANCELUSER = @USERCODE WHERE DBN_SLNO = @SLNO", connection)
                ' The Char flag is sent as a one-letter string: 'Y' becomes "Y".
                command.Parameters.AddWithValue("CANCEL", Appointment.DBC_BOOKCANCEL.ToString())
                command.Parameters.AddWithValue("REMARKS", Appointment.DBC_REMARKS)
                command.Parameters.AddWithValue("USERCODE", Appointment.UserCode)
                command.Parameters.AddWithValue("SLNO", Appointment.DBN_SLNO)
                ' ExecuteNonQuery returns the number of rows changed, so 0 means no booking had
                ' this serial.
                Return command.ExecuteNonQuery() > 0
            End Using
        End Function

    End Class
End Namespace
