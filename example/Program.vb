''' <summary>
''' An example host program: a form holding a SubSonicBar that fills left to right with its
''' percentage caption, showing the value of a TrackBar from 0 to 100.
''' </summary>
Module Program

    Sub Main()
        Dim Bar As New SubSonicBar With {.Location = New Point(20, 20), .Size = New Size(300, 40)}
        Dim Slider As New TrackBar With {.Location = New Point(20, 80), .Width = 300, .Minimum = 0, .Maximum = 100, .TickFrequency = 10}
        Dim Host As New Form With {.Text = "SubSonicBar example", .ClientSize = New Size(340, 140)}
        Host.Controls.Add(Bar)
        Host.Controls.Add(Slider)

        ' The bar lays out its layers when it is first shown, so the direction is set after that.
        AddHandler Host.Shown,
            Sub()
                Bar.SetFillDirectionLeftToRight()
                Bar.ActivateAutoPercentage(Color.White, Color.Black, True)
                Bar.SetValue(Slider.Value, Slider.Maximum)
            End Sub
        AddHandler Slider.ValueChanged, Sub() Bar.SetValue(Slider.Value, Slider.Maximum)

        Application.Run(Host)
    End Sub

End Module
