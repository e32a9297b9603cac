' Shows Excel's current RTD throttle interval in a text box and lets the user change it. The
' constructor reads the value from the Excel application held by RtdGlobal.ExcelHandle. OK and
' Apply check the text and pass it to SetRTDThrottleInterval; OK then closes the form. Default
' writes 200 to both the box and Excel. Closing drops the "formSettings" entry from cCurrentForms.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel

Public Class Settings

    Public Sub New()
        InitializeComponent()
        InitFormComponents()
    End Sub

    ''' <summary>
    ''' Runs however the form is closed (OK, Cancel or the window's close box), so the entry is
    ''' removed in every case.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        cCurrentForms.Remove("formSettings")
    End Sub

    Sub InitFormComponents()
        ' read and display current setting
        Dim iThrottle As Integer
        iThrottle = RtdGlobal.ExcelHandle.ExcelApp.RTD.ThrottleInterval
        textboxThrottle.Text = CStr(iThrottle)
    End Sub

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        ' OrElse means CDbl runs only on text IsNumeric accepted. The range test stops CInt from
        ' overflowing: "3000000000" gets this message rather than an exception.
        If IsNumeric(textboxThrottle.Text) = False OrElse Math.Abs(CDbl(textboxThrottle.Text)) > Integer.MaxValue Then
            MsgBox("You must enter a valid number for the RTD Throttle Interval.", MsgBoxStyle.Exclamation)
            Return
        End If

        Dim iThrottle As Integer
        ' CInt rounds to even, so "2.5" becomes 2 and "-0.4" becomes 0 and passes the check below.
        ' The five-character box still takes exponents such as "9e99", beyond Integer range, so
        ' the check above refuses those as not valid.
        iThrottle = CInt(textboxThrottle.Text)

        If iThrottle < 0 Then
            MsgBox("You must enter a non-negative number for the RTD Throttle Interval.", MsgBoxStyle.Exclamation)
            Return
        End If

        RtdGlobal.ExcelHandle.SetRTDThrottleInterval(iThrottle)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same checks as OK, but the form stays open so further values can be tried.
    ''' </summary>
    Private Sub buttonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonApply.Click

        If IsNumeric(textboxThrottle.Text) = False OrElse Math.Abs(CDbl(textboxThrottle.Text)) > Integer.MaxValue Then
            MsgBox("You must enter a valid number for the RTD Throttle Interval.", MsgBoxStyle.Exclamation)
            Return
        End If

        Dim iThrottle As Integer
        iThrottle = CInt(textboxThrottle.Text)

        If iThrottle < 0 Then
            MsgBox("You must enter a non-negative number for the RTD Throttle Interval.", MsgBoxStyle.Exclamation)
            Return
        End If

        RtdGlobal.ExcelHandle.SetRTDThrottleInterval(iThrottle)

    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.Close()
    End Sub

    Private Sub buttonDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDefault.Click
        ' Sets the box and Excel directly, skipping validation, since 200 is a fixed non-negative
        ' value.
        textboxThrottle.Text = "200"
        RtdGlobal.ExcelHandle.SetRTDThrottleInterval(200)
    End Sub
End Class
