' Stand-in for Outlook's interop types (Microsoft.Office.Interop.Outlook): only the members
' ShowReminders calls, plus the Reminder window that Outlook shows when a reminder comes due.

Namespace Global.Microsoft.Office.Interop.Outlook
    Public Class Application
        Public ReadOnly Property Reminders As New Reminders
    End Class

    Public Class Reminder
        Public Property IsVisible As Boolean
    End Class

    Public Class Reminders
        Public Event ReminderFire(ByVal ReminderObject As Reminder)

        ' Placed to overlap the main window but leave its controls free.
        Private ReadOnly window As New Windows.Forms.Form With {.Text = "Reminder", .ShowInTaskbar = False,
            .StartPosition = Windows.Forms.FormStartPosition.Manual, .Location = New Drawing.Point(120, 110)}
        Private ReadOnly list As New Windows.Forms.ListBox With {.Dock = Windows.Forms.DockStyle.Fill}

        Public Sub New()
            window.Controls.Add(list)
            ' Closing the window hides it, so the reminders due so far stay listed.
            AddHandler window.FormClosing, Sub(sender, e)
                                               e.Cancel = e.CloseReason = Windows.Forms.CloseReason.UserClosing
                                               If e.Cancel Then window.Hide()
                                           End Sub
        End Sub

        ''' <summary>
        ''' Makes a reminder come due now: the Reminder window lists it, left behind the window in
        ''' front, as Outlook often leaves it, and ReminderFire is raised.
        ''' </summary>
        Friend Sub Remind(ByVal subject As String, ByVal front As Windows.Forms.Form)
            list.Items.Add(subject)
            window.Show()
            Windows.Forms.Application.DoEvents()
            front.BringToFront()
            Windows.Forms.Application.DoEvents()
            Dim reminder As New Reminder With {.IsVisible = True}
            RaiseEvent ReminderFire(reminder)
        End Sub
    End Class

    Public Class AppointmentItem
    End Class

    Public Class Inspector
    End Class

    Public Class Explorer
    End Class
End Namespace
