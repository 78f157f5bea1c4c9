''' <summary>
''' Test helper: each test gets a 200 by 40 SubSonicBar on a shown Form, as a host program places
''' it, and can read the message boxes that the control shows.
''' </summary>
Public MustInherit Class HostedBar
    Implements IDisposable

    Protected ReadOnly Host As New Form With {.ClientSize = New Size(300, 120), .StartPosition = FormStartPosition.Manual}
    Protected ReadOnly Bar As New SubSonicBar With {.Size = New Size(200, 40)}

    Protected Sub New()
        Host.Controls.Add(Bar)
        Host.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs act, waits for the message box it leads to, closes it and returns "title: text", or
    ''' Nothing when no message box shows within five seconds.
    ''' </summary>
    Protected Function Message(act As Action) As String
        Dim seen As String = Nothing
        Using closer As New Timer With {.Interval = 20}
            AddHandler closer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms
                        If box.GetType().Name = "MessageBoxForm" Then
                            seen = box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                            box.Close()
                            Exit For
                        End If
                    Next
                End Sub
            closer.Start()
            act()
            Dim deadline = Date.Now.AddSeconds(5)
            While seen Is Nothing AndAlso Date.Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        End Using
        Return seen
    End Function

    ''' <summary>A Bitmap of the given size filled with one colour.</summary>
    Protected Shared Function Filled(width As Integer, height As Integer, colour As Color) As Bitmap
        Dim picture As New Bitmap(width, height)
        Using g = Graphics.FromImage(picture)
            g.Clear(colour)
        End Using
        Return picture
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
        Application.DoEvents()
    End Sub

End Class
