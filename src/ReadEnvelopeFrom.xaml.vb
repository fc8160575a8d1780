''' <summary>
''' Provides a split button control whose main button raises one of three events (AutoCADClicked,
''' InventorClicked or SolidworksClicked), chosen by the SelectedType string, and whose drop-down
''' context menu lets the user change that choice. The menu is built in code on Loaded and dropped
''' on Unloaded, so it is rebuilt each time the control is loaded. Each menu row is a StackPanel
''' holding an icon and a button, and the WithEvents fields let the Handles clauses below drive
''' click and hover behaviour. Picking a row stores the new type, closes the menu, refreshes the
''' main caption and icon, and raises the matching event at once.
''' </summary>
Public Class ReadEnvelopeFrom

    ''' <summary>
    ''' Holds the current key, compared by value against strAutoCAD, strInventor and strSolidWorks.
    ''' It starts as "AUTOCAD", which equals strAutoCAD, so a first click on the main button raises
    ''' AutoCADClicked.
    ''' </summary>
    Private SelectedType As String = "AUTOCAD"
    Event AutoCADClicked()
    Event InventorClicked()
    Event SolidworksClicked()

    ''' <summary>
    ''' The B icons are the resting look paired with black text, and the W icons are the hover look
    ''' paired with white text or a gray background. Each is a relative pack URI resolved against
    ''' the component's resources.
    ''' </summary>
    Private strUriAutoCADB As String = "/MiroLin;component/Resources/ImportDark.ico"
    Private strUriInventorB As String = "/MiroLin;component/Resources/ImportDark.ico"
    Private strUriSolidworksB As String = "/MiroLin;component/Resources/ImportDark.ico"

    Private strUriAutoCADW As String = "/MiroLin;component/Resources/ImportDark.ico"
    Private strUriInventorW As String = "/MiroLin;component/Resources/ImportDark.ico"
    Private strUriSolidworksW As String = "/MiroLin;component/Resources/ImportDark.ico"

    Private oContextMenu As ContextMenu

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new instance in AddSubMenusToContextMenu
    ''' moves the Handles wiring onto that instance. This keeps the click and hover handlers working
    ''' after a rebuild.
    ''' </summary>
    Private WithEvents ReadFromAutoCADBtn As Button
    Private WithEvents ReadFromInventorBtn As Button
    Private WithEvents ReadFromSolidworksBtn As Button

    Private WithEvents ReadFromAutoCADPnl As StackPanel
    Private WithEvents ReadFromInventorPnl As StackPanel
    Private WithEvents ReadFromSolidworksPnl As StackPanel

    Private WithEvents AutoCADMenuImg As Image
    Private WithEvents InventorMenuImg As Image
    Private WithEvents SolidworksMenuImg As Image

    ''' <summary>
    ''' Only opens the menu; it assumes AddSubMenusToContextMenu has already run on Loaded and that
    ''' Unloaded has not cleared oContextMenu since.
    ''' </summary>
    Private Sub btnDropDown_Click(sender As Object, e As RoutedEventArgs)
        oContextMenu.IsOpen = True
    End Sub

    ''' <summary>
    ''' Builds or rebuilds the three menu rows. Widths are read from ActualWidth at the moment of
    ''' the call, so they do not follow later resizes of the control. The menu instance is reused if
    ''' it exists; its items and all row panels, images and buttons are replaced.
    ''' </summary>
    Private Sub AddSubMenusToContextMenu()
        If oContextMenu Is Nothing Then oContextMenu = New ContextMenu()

        ' Any exception while clearing the old items is swallowed, and the build goes on with the
        ' new rows.
        Try
            oContextMenu.Items.Clear()
        Catch ex As Exception
        End Try

        ' FindResource throws if "ContextStyle1" cannot be found in the resource lookup chain, so
        ' that style must be reachable from this control.
        oContextMenu.Style = FindResource("ContextStyle1")


        ' The old panel's children are cleared before the field is replaced, which detaches the
        ' old image and button from it.
        If ReadFromAutoCADPnl IsNot Nothing Then
            ReadFromAutoCADPnl.Children.Clear()
            ReadFromAutoCADPnl = Nothing
        End If

        ReadFromAutoCADPnl = New StackPanel
        ReadFromAutoCADPnl.Orientation = Orientation.Horizontal
        ReadFromAutoCADPnl.Width = ActualWidth
        AutoCADMenuImg = New System.Windows.Controls.Image()
        AutoCADMenuImg.Width = 30
        AutoCADMenuImg.Height = 30
        AutoCADMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriAutoCADB, UriKind.Relative))
        AutoCADMenuImg.Stretch = System.Windows.Media.Stretch.None
        ReadFromAutoCADPnl.Children.Add(AutoCADMenuImg)

        ReadFromAutoCADBtn = New Button()
        ReadFromAutoCADBtn.Content = "Read from AutoCAD"
        ' FormatMenuButton sizes the button to leave room for the 30-wide icon placed before it in
        ' the row.
        FormatMenuButton(ReadFromAutoCADBtn)
        ReadFromAutoCADPnl.Children.Add(ReadFromAutoCADBtn)
        ReadFromAutoCADPnl.Background = System.Windows.Media.Brushes.White

        If ReadFromInventorPnl IsNot Nothing Then
            ReadFromInventorPnl.Children.Clear()
            ReadFromInventorPnl = Nothing
        End If
        ReadFromInventorPnl = New StackPanel
        ReadFromInventorPnl.Orientation = Orientation.Horizontal
        ReadFromInventorPnl.Width = ActualWidth
        InventorMenuImg = New System.Windows.Controls.Image()
        InventorMenuImg.Width = 30
        InventorMenuImg.Height = 30
        InventorMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriInventorB, UriKind.Relative))
        InventorMenuImg.Stretch = System.Windows.Media.Stretch.None
        ReadFromInventorPnl.Children.Add(InventorMenuImg)

        ReadFromInventorBtn = New Button()
        ReadFromInventorBtn.Content = "Read from Inventor Drawing"
        FormatMenuButton(ReadFromInventorBtn)
        ReadFromInventorPnl.Children.Add(ReadFromInventorBtn)
        ReadFromInventorPnl.Background = System.Windows.Media.Brushes.White

        If ReadFromSolidworksPnl IsNot Nothing Then
            ReadFromSolidworksPnl.Children.Clear()
            ReadFromSolidworksPnl = Nothing
        End If
        ReadFromSolidworksPnl = New StackPanel
        ReadFromSolidworksPnl.Orientation = Orientation.Horizontal
        ReadFromSolidworksPnl.Width = ActualWidth
        SolidworksMenuImg = New System.Windows.Controls.Image()
        SolidworksMenuImg.Width = 30
        SolidworksMenuImg.Height = 30
        SolidworksMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriSolidworksB, UriKind.Relative))
        SolidworksMenuImg.Stretch = System.Windows.Media.Stretch.None
        ReadFromSolidworksPnl.Children.Add(SolidworksMenuImg)

        ReadFromSolidworksBtn = New Button()
        ReadFromSolidworksBtn.Content = "Read from SolidWorks Drawing"
        FormatMenuButton(ReadFromSolidworksBtn)
        ReadFromSolidworksPnl.Children.Add(ReadFromSolidworksBtn)
        ReadFromSolidworksPnl.Background = System.Windows.Media.Brushes.White

        ReadFromSolidworksPnl.HorizontalAlignment = HorizontalAlignment.Left

        ' A uniform margin of -5 lets each row extend 5 units past its item slot on every side.
        ReadFromAutoCADPnl.Margin = New Thickness(-5)
        ReadFromInventorPnl.Margin = New Thickness(-5)
        ReadFromSolidworksPnl.Margin = New Thickness(-5)

        oContextMenu.Items.Add(ReadFromAutoCADPnl)
        oContextMenu.Items.Add(ReadFromInventorPnl)
        oContextMenu.Items.Add(ReadFromSolidworksPnl)

        ' The menu opens directly below this control and matches its width, so it appears as this
        ' button's drop-down.
        oContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
        oContextMenu.PlacementTarget = Me
        oContextMenu.Width = ActualWidth
        oContextMenu.Padding = New Thickness(0, 0, 0, 0)
        oContextMenu.Margin = New Thickness(0)
        oContextMenu.BorderBrush = System.Windows.Media.Brushes.LightGray
        oContextMenu.HasDropShadow = False
        oContextMenu.HorizontalContentAlignment = System.Windows.HorizontalAlignment.Left
    End Sub

    ''' <summary>
    ''' Applies the shared row-button look. For example, with ActualWidth 200 the button is 170
    ''' wide, and together with the 30-wide icon it fills the 200-wide row panel.
    ''' </summary>
    Private Sub FormatMenuButton(ByRef oButton As Button)
        oButton.Style = FindResource("MLMButton2")
        oButton.Width = ActualWidth - 30
        oButton.Height = 30
        oButton.HorizontalContentAlignment = HorizontalAlignment.Left
        oButton.Background = System.Windows.Media.Brushes.White
        oButton.FontSize = 14
    End Sub

    ''' <summary>
    ''' Raises the event for the current SelectedType. It exits early while the menu is open, so a
    ''' click that happens while the drop-down is showing raises nothing. If SelectedType matches
    ''' none of the three keys, no event is raised.
    ''' </summary>
    Private Sub btnMain_Click(sender As Object, e As RoutedEventArgs) Handles btnMain.Click
        If oContextMenu IsNot Nothing AndAlso oContextMenu.IsOpen = True Then
            Exit Sub
        End If

        If SelectedType = strAutoCAD Then
            RaiseEvent AutoCADClicked()
        ElseIf SelectedType = strInventor Then
            RaiseEvent InventorClicked()
        ElseIf SelectedType = strSolidWorks Then
            RaiseEvent SolidworksClicked()
        End If
    End Sub

    ''' <summary>
    ''' Switches the main button to its hover look: the W icon for the current type and a white
    ''' caption. The caption text is set again here so it always names the current type.
    ''' </summary>
    Private Sub btnMain_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles btnMain.MouseEnter
        If SelectedType = strAutoCAD Then
            lblCaption.Content = "Read From AutoCAD"
            imgMain.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriAutoCADW, UriKind.Relative))
        ElseIf SelectedType = strInventor Then
            lblCaption.Content = "Read From Inventor Drawing"
            imgMain.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriInventorW, UriKind.Relative))
        ElseIf SelectedType = strSolidWorks Then
            lblCaption.Content = "Read From SolidWorks Drawing"
            imgMain.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriSolidworksW, UriKind.Relative))
        End If
        lblCaption.Foreground = System.Windows.Media.Brushes.White
    End Sub


    ''' <summary>
    ''' Restores the resting look with the B icon and a black caption. The ReadFrom*_Click handlers
    ''' also call it directly to refresh the caption and icon after the type changes; the event args
    ''' are not used.
    ''' </summary>
    Private Sub btnMain_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles btnMain.MouseLeave
        If SelectedType = strAutoCAD Then
            lblCaption.Content = "Read From AutoCAD"
            imgMain.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriAutoCADB, UriKind.Relative))
        ElseIf SelectedType = strInventor Then
            lblCaption.Content = "Read From Inventor Drawing"
            imgMain.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriInventorB, UriKind.Relative))
        ElseIf SelectedType = strSolidWorks Then
            lblCaption.Content = "Read From SolidWorks Drawing"
            imgMain.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriSolidworksB, UriKind.Relative))
        End If
        lblCaption.Foreground = System.Windows.Media.Brushes.Black
    End Sub

    ''' <summary>
    ''' Menu selection: the order is store the type, close the menu, refresh the main button, then
    ''' raise the event. This means handlers of AutoCADClicked already see the updated caption and a
    ''' later main-button click repeats this choice.
    ''' </summary>
    Private Sub ReadFromAutoCADBtn_Click(sender As Object, e As RoutedEventArgs) Handles ReadFromAutoCADBtn.Click
        SelectedType = strAutoCAD
        If oContextMenu IsNot Nothing Then
            oContextMenu.IsOpen = False
        End If
        btnMain_MouseLeave(btnMain, Nothing)
        RaiseEvent AutoCADClicked()
    End Sub
    ''' <summary>
    ''' Same sequence as the first row, using strInventor and InventorClicked.
    ''' </summary>
    Private Sub ReadFromInventorBtn_Click(sender As Object, e As RoutedEventArgs) Handles ReadFromInventorBtn.Click
        SelectedType = strInventor
        If oContextMenu IsNot Nothing Then
            oContextMenu.IsOpen = False
        End If
        btnMain_MouseLeave(btnMain, Nothing)
        RaiseEvent InventorClicked()
    End Sub

    ''' <summary>
    ''' Same sequence as the first row, using strSolidWorks and SolidworksClicked.
    ''' </summary>
    Private Sub ReadFromSolidworksBtn_Click(sender As Object, e As RoutedEventArgs) Handles ReadFromSolidworksBtn.Click
        SelectedType = strSolidWorks
        If oContextMenu IsNot Nothing Then
            oContextMenu.IsOpen = False
        End If
        btnMain_MouseLeave(btnMain, Nothing)
        RaiseEvent SolidworksClicked()
    End Sub

    ''' <summary>
    ''' Hover highlight for a row: the panel and button turn gray with white text, and the icon
    ''' switches to its W variant. The MouseLeave handler undoes exactly these four changes.
    ''' </summary>
    Private Sub ReadFromAutoCADPnl_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ReadFromAutoCADPnl.MouseEnter
        ReadFromAutoCADBtn.Background = System.Windows.Media.Brushes.Gray
        ReadFromAutoCADPnl.Background = System.Windows.Media.Brushes.Gray
        ReadFromAutoCADBtn.Foreground = System.Windows.Media.Brushes.White
        AutoCADMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriAutoCADW, UriKind.Relative))
    End Sub

    Private Sub ReadFromAutoCADPnl_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ReadFromAutoCADPnl.MouseLeave
        ReadFromAutoCADBtn.Background = System.Windows.Media.Brushes.White
        ReadFromAutoCADPnl.Background = System.Windows.Media.Brushes.White
        ReadFromAutoCADBtn.Foreground = System.Windows.Media.Brushes.Black
        AutoCADMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriAutoCADB, UriKind.Relative))
    End Sub
    Private Sub ReadFromInventorPnl_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ReadFromInventorPnl.MouseEnter
        ReadFromInventorBtn.Background = System.Windows.Media.Brushes.Gray
        ReadFromInventorPnl.Background = System.Windows.Media.Brushes.Gray
        ReadFromInventorBtn.Foreground = System.Windows.Media.Brushes.White
        InventorMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriInventorW, UriKind.Relative))
    End Sub
    Private Sub ReadFromInventorPnl_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ReadFromInventorPnl.MouseLeave
        ReadFromInventorBtn.Background = System.Windows.Media.Brushes.White
        ReadFromInventorPnl.Background = System.Windows.Media.Brushes.White
        ReadFromInventorBtn.Foreground = System.Windows.Media.Brushes.Black
        InventorMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriInventorB, UriKind.Relative))
    End Sub

    Private Sub ReadFromSolidworksPnl_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ReadFromSolidworksPnl.MouseEnter
        ReadFromSolidworksBtn.Background = System.Windows.Media.Brushes.Gray
        ReadFromSolidworksPnl.Background = System.Windows.Media.Brushes.Gray
        ReadFromSolidworksBtn.Foreground = System.Windows.Media.Brushes.White
        SolidworksMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriSolidworksW, UriKind.Relative))
    End Sub
    Private Sub ReadFromSolidworksPnl_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ReadFromSolidworksPnl.MouseLeave
        ReadFromSolidworksBtn.Background = System.Windows.Media.Brushes.White
        ReadFromSolidworksPnl.Background = System.Windows.Media.Brushes.White
        ReadFromSolidworksBtn.Foreground = System.Windows.Media.Brushes.Black
        SolidworksMenuImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri(strUriSolidworksB, UriKind.Relative))
    End Sub

    ''' <summary>
    ''' Builds the menu once the control has its laid-out size, because the rows take their widths
    ''' from ActualWidth.
    ''' </summary>
    Private Sub ReadEnvelopeFrom_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddSubMenusToContextMenu()
    End Sub

    ''' <summary>
    ''' Closes the menu and releases it. A later Loaded finds oContextMenu as Nothing, so
    ''' AddSubMenusToContextMenu creates a fresh instance.
    ''' </summary>
    Private Sub ReadEnvelopeFrom_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        If oContextMenu IsNot Nothing Then
            oContextMenu.IsOpen = False
            oContextMenu = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Type keys for SelectedType. Instance field initializers run at construction, before any
    ''' event handler, so placing these declarations last does not affect the comparisons above.
    ''' </summary>
    Private strAutoCAD As String = "AUTOCAD"
    Private strInventor As String = "INVENTOR"
    Private strSolidWorks As String = "SOLIDWORKS"

End Class
