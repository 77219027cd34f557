Imports Cylaza.Mediware.CAS.Domain
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Cylaza.Mediware.CAS.Core
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Security.Cryptography
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Public Class CancelAppointment
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Shows one dialysis appointment in a popup and lets the user cancel it with a reason. On
    ''' first load, Page_Load reads the appointment serial and a start-minutes time string from the
    ''' query string, fills read-only labels and keeps the serial in the hidden field txtBK_SLNO. On
    ''' postback, the save handler reloads the appointment by that serial, marks it cancelled with
    ''' the entered remarks and the session user, and closes the parent dialog on success. Failures
    ''' go through ShowMessage.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Page_Load also runs on postbacks, so this session check covers the save handler too; the
        ' redirect ends the request.
        If Len(Session("UserCode")) <= 0 Then
            Response.Redirect("ErrorForm.aspx?Message=Session Expired.")
        End If

        If Not IsPostBack Then
            Dim dialBll As DialysisBLL = New DialysisBLL()
            Dim DialAppointmentAtt As DialAppoinment
            Dim generic As New GenFunction
            Dim Time As String, SlotMinutes As Long, StartTime As String
            Dim TimeParts As String()
            Try
                If Not IsNothing(Request.Item("AppSerial")) Then
                    Time = Request.Item("Time").Trim()

                    ' Time must look like "09:30-240": here StartTime becomes "09:30" and
                    ' SlotMinutes 240. A value with no '-' or a non-numeric tail throws, which is
                    ' logged and reported in the catch below.
                    TimeParts = Time.Split("-"c)
                    StartTime = TimeParts(0)
                    SlotMinutes = CType(TimeParts(1), Long)

                    DialAppointmentAtt = dialBll.GetAppoinmentDTO(Request.Item("AppSerial").Trim())
                    ' A blank PT_NO shows only the name; otherwise it shows "PT_NO - name".
                    lblPatient.InnerText = IIf(DialAppointmentAtt.PT_NO.Trim.Length = 0, "", DialAppointmentAtt.PT_NO.Trim & " - ") & DialAppointmentAtt.DBC_PTNAME.Trim
                    lblAddress.InnerText = DialAppointmentAtt.DBC_PTADD1.Trim
                    lblMobile.InnerText = DialAppointmentAtt.DBC_PTMOBILE.Trim
                    lblNotes.InnerText = DialAppointmentAtt.DBC_RDNOTES.Trim
                    lblAppDocName.InnerText = DialAppointmentAtt.EQ_NAME.Trim
                    lblAppDate.InnerHtml = DialAppointmentAtt.DBD_BOOKDATE.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    lblAppStartTime.InnerText = StartTime
                    lblAppEndTime.InnerText = DialAppointmentAtt.DBD_BOOKTOTIME.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                    ' The difference between a time and that time plus SlotMinutes is SlotMinutes
                    ' itself, so 240 displays as "240 Minutes".
                    lblAppDuration.InnerHtml = DateDiff(DateInterval.Minute, DialAppointmentAtt.DBD_BOOKFRMTIME, DialAppointmentAtt.DBD_BOOKFRMTIME.AddMinutes(SlotMinutes)) & " Minutes"
                    ' The hidden serial is what lets the save postback find the same appointment.
                    txtBK_SLNO.Value = DialAppointmentAtt.DBN_SLNO
                    txtCancelRemarks.Value = DialAppointmentAtt.DBC_REMARKS.Trim
                    txtCancelRemarks.Focus()
                End If
            Catch ex As Exception
                generic.AddToLogFile("Method : " & Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
                Response.Write("Failed to Fill Details.")
            End Try
        End If
    End Sub


    Protected Sub btnSaveAppointment_ServerClick(sender As Object, e As EventArgs) Handles btnSaveAppointment.ServerClick
        Try

            Dim dialBll As DialysisBLL = New DialysisBLL()
            Dim DialAppointmentAtt As DialAppoinment
            Dim generic As New GenFunction
            ' Blank remarks block the cancellation and only raise a client-side warning.
            If Not txtCancelRemarks.Value.Trim.Length = 0 Then
                Dim bResult As Boolean = False
                ' The record is fetched again instead of being rebuilt from the displayed labels.
                DialAppointmentAtt = dialBll.GetAppoinmentDTO(txtBK_SLNO.Value.Trim)
                DialAppointmentAtt.DBC_BOOKCANCEL = "Y"c
                DialAppointmentAtt.DBC_REMARKS = txtCancelRemarks.Value.Trim
                DialAppointmentAtt.UserCode = Session("UserCode")
                bResult = dialBll.CancelAppoinmentShedule(DialAppointmentAtt)
                If bResult Then
                    ' Closes the jQuery UI dialog that hosts this page in the parent window.
                    RunScript("window.parent.$('#AppointmentDiv').dialog('close');")
                Else
                    ShowMessage("Failed to Cancel Appointment.")
                End If
            Else
                generic.RunScript(Me, "ShowError('Warning', 'Enter Reason for Cancellation')", False)
                txtCancelRemarks.Focus()
            End If
        Catch ex As Exception
            ShowMessage(ex.Message)
        End Try
    End Sub

    Private Sub RunScript(ByVal Script As String)
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "Message", Script, True)
    End Sub

    Private Sub ShowMessage(ByVal sMessage As String, Optional bAutoHide As Boolean = True)
        ' The message is HTML-encoded and then escaped for a single-quoted JavaScript string, so
        ' quotes and markup in it appear as plain text.
        Dim sScript As String = "$('#divMessage').html('" + HttpUtility.JavaScriptStringEncode(HttpUtility.HtmlEncode(sMessage)) + "');$('#divMessage').show();"
        If bAutoHide Then
            ' The message fades out after 6000 ms.
            sScript = sScript + "$('#divMessage').delay(6000).fadeOut('slow');"
        End If
        ' A time-plus-random key lets several messages in one request register as separate blocks,
        ' because blocks with the same type and key are registered only once.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(500)), sScript, True)
    End Sub

End Class
