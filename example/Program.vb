''' <summary>
''' Shows a ReadEnvelopeFrom in a window and puts the name of each event it raises into a label.
''' </summary>
Module Program

    <STAThread>
    Sub Main()
        Dim app As New Application()
        Dim lblRaised As New Label With {.Content = "No event raised yet"}
        ' The menu takes the control's ActualWidth, so the control is given a width.
        Dim reader As New MiroLin.ReadEnvelopeFrom With {.Width = 260, .HorizontalAlignment = HorizontalAlignment.Left}
        AddHandler reader.AutoCADClicked, Sub() lblRaised.Content = "AutoCADClicked"
        AddHandler reader.InventorClicked, Sub() lblRaised.Content = "InventorClicked"
        AddHandler reader.SolidworksClicked, Sub() lblRaised.Content = "SolidworksClicked"

        Dim panel As New StackPanel With {.Margin = New Thickness(10)}
        panel.Children.Add(reader)
        panel.Children.Add(lblRaised)
        app.Run(New Window With {.Title = "ReadEnvelopeFrom example", .Width = 400, .Height = 250, .Content = panel})
    End Sub

End Module
