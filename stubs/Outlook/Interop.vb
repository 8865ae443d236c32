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

        ' Placed to overlap the main window but leave its controls free. Closing it dismisses the
        ' reminders it lists, and the next one that comes due gets a new window.
        Private window As Windows.Forms.Form

        ''' <summary>
        ''' Makes a reminder come due now and raises ReminderFire. An open Reminder window lists it,
        ''' left behind the window in front, as Outlook often leaves it. Else, as in Outlook, a new
        ''' Reminder window is made after ReminderFire, once messages are handled again.
        ''' </summary>
        Friend Sub Remind(ByVal subject As String, ByVal front As Windows.Forms.Form)
            If window Is Nothing OrElse window.IsDisposed Then
                front.BeginInvoke(Sub()
                                      window = New Windows.Forms.Form With {.Text = "Reminder", .ShowInTaskbar = False,
                                          .StartPosition = Windows.Forms.FormStartPosition.Manual, .Location = New Drawing.Point(120, 110)}
                                      window.Controls.Add(New Windows.Forms.ListBox With {.Dock = Windows.Forms.DockStyle.Fill})
                                      List(subject, front)
                                  End Sub)
            Else
                List(subject, front)
            End If
            Dim reminder As New Reminder With {.IsVisible = True}
            RaiseEvent ReminderFire(reminder)
        End Sub

        Private Sub List(ByVal subject As String, ByVal front As Windows.Forms.Form)
            CType(window.Controls(0), Windows.Forms.ListBox).Items.Add(subject)
            window.Show()
            Windows.Forms.Application.DoEvents()
            front.BringToFront()
            Windows.Forms.Application.DoEvents()
        End Sub
    End Class

    Public Class AppointmentItem
    End Class

    Public Class Inspector
    End Class

    Public Class Explorer
    End Class
End Namespace
