' A progress bar control built from two picture boxes, BackGround and ForeGround, stacked over the
' whole control so that changing one box's width or height shows the fill level. A caller first
' picks a fill direction, which lays out the boxes, decides which one is in front and records
' FillDirection. SetValue then turns a value into a percentage and resizes the front box. Images,
' colours, borders, grayscale and a clipping shape (rectangle, ellipse or a region traced from a
' skin image) change how the boxes look, and an optional percentage caption is drawn onto both
' boxes after each SetValue. Shape and Borders are read by the Paint handlers, which add an
' ellipse outline for the ellipse shape.
Imports System.Runtime.InteropServices

Public Class SubSonicBar

    Friend myBackGroundImage As Image
    Friend myForeGroundImage As Image
    Friend MyHeight As Integer
    Friend MyWidth As Integer
    ''' <summary>
    ''' Set by the fill-direction methods: 1 left to right, 2 right to left, 3 bottom to top, 4 top
    ''' to bottom; the default 0 makes SetValue change no box size.
    ''' </summary>
    Friend FillDirection As Integer
    Friend ImageToConvert As Bitmap
    Friend ConvertedImage As Bitmap
    ''' <summary>
    ''' 1 rectangle, 2 ellipse, 3 custom skin; the Paint handlers draw the outline only when this is
    ''' 2.
    ''' </summary>
    Friend Shape As Integer
    Friend Borders As Boolean = False
    ''' <summary>
    ''' SetValue sets this and nothing here clears it, so after the first value is set, Resize stops
    ''' laying out the boxes again.
    ''' </summary>
    Friend Working As Boolean = False
    ''' <summary>
    ''' When True, SetValue redraws the caption with drawColor1 on BackGround and drawColor2 on
    ''' ForeGround.
    ''' </summary>
    Friend AutoCaption As Boolean = False
    Friend drawColor1 As Color
    Friend drawColor2 As Color
    Friend drawAutoSuffix As Boolean = False

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub


    ' Functions for Property Panel
    Private Sub SubSonicBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both boxes start at the control's full size, so nothing looks filled until a
        ' fill-direction method lays them out.
        BackGround.Left = 0
        BackGround.Top = 0
        BackGround.Height = Me.Height
        BackGround.Width = Me.Width

        ForeGround.Left = 0
        ForeGround.Top = 0
        ForeGround.Height = Me.Height
        ForeGround.Width = Me.Width

        MyWidth = Me.Width
        MyHeight = Me.Height
        IsReadyToReg = True
    End Sub
    ' End Functions for Property Panel

    '
    ' Functions for Back Picture Box
    '
    ' Load my BackGroundImage by Path
    Public Function LoadBackGroundImageByPath(ByVal ImagePath As String)
        ' Any failure, such as a missing file or bad image data, goes to the message box below and
        ' returns, so myBackGroundImage keeps its previous image.
        On Error GoTo ErrorRoutine

        ' DoEvents on both sides lets pending window messages run so the picture box repaints with
        ' the new image straight away.
        Application.DoEvents()
        BackGround.Image = Image.FromFile(ImagePath)
        Application.DoEvents()

        myBackGroundImage = BackGround.Image
        Exit Function
ErrorRoutine:
        MsgBox("The path you gived me appear to be not valid.", MsgBoxStyle.Exclamation, "SubSonicBar Control")
        Exit Function
    End Function
    ' Load My BackGroundImage by Image
    Public Function LoadBackGroundImageByImage(ByVal ImageObject As Image)
        On Error GoTo ErrorRoutine

        Application.DoEvents()
        BackGround.Image = ImageObject
        Application.DoEvents()

        myBackGroundImage = BackGround.Image
        Exit Function
ErrorRoutine:
        MsgBox("The Image you gived me appear to be not valid.", MsgBoxStyle.Exclamation, "SubSonicBar Control")
        Exit Function
    End Function


    '
    ' Functions for Fore Picture Box
    '
    ' Load my ForeGroundImage by Path
    Public Function LoadForeGroundImageByPath(ByVal ImagePath As String)
        On Error GoTo ErrorRoutine

        Application.DoEvents()
        ForeGround.Image = Image.FromFile(ImagePath)
        Application.DoEvents()

        myForeGroundImage = ForeGround.Image
        Exit Function
ErrorRoutine:
        MsgBox("The path you gived me appear to be not valid.", MsgBoxStyle.Exclamation, "SubSonicBar Control")
        Exit Function
    End Function
    ' Load My ForeGroundImage by Image
    Public Function LoadForeGroundImageByImage(ByVal ImageObject As Image, _
     ByVal Stretch As Boolean)
        On Error GoTo ErrorRoutine

        Application.DoEvents()
        ForeGround.Image = ImageObject
        Application.DoEvents()

        myForeGroundImage = ForeGround.Image
        Exit Function
ErrorRoutine:
        MsgBox("The Image you gived me appear to be not valid.", MsgBoxStyle.Exclamation, "SubSonicBar Control")
        Exit Function
    End Function


    '
    ' Clear All Pictures Functions
    '
    Public Function ClearImages()
        ' Only the displayed images are cleared; myBackGroundImage and myForeGroundImage keep
        ' their references.
        BackGround.Image = Nothing
        ForeGround.Image = Nothing
        BackGround.Refresh()
        ForeGround.Refresh()
    End Function


    '
    ' Set BackGroundColor
    '
    Public Function SetBackGroundColor(ByVal SelectedColor As System.Drawing.Color)
        On Error GoTo ErrorRoutine

        Application.DoEvents()
        BackGround.BackColor = SelectedColor
        Application.DoEvents()
        Exit Function
ErrorRoutine:
        MsgBox("The Color you gived me appear to be not valid.", MsgBoxStyle.Exclamation, "SubSonicBar Control")
        Exit Function
    End Function

    '
    ' Set ForeGroundColor
    '
    Public Function SetForeGroundColor(ByVal SelectedColor As System.Drawing.Color)
        On Error GoTo ErrorRoutine

        Application.DoEvents()
        ForeGround.BackColor = SelectedColor
        Application.DoEvents()
        Exit Function
ErrorRoutine:
        MsgBox("The Color you gived me appear to be not valid.", MsgBoxStyle.Exclamation, "SubSonicBar Control")
        Exit Function
    End Function

    '
    'Setting Fill Direction
    '
    ' Left to Right 
    Public Function SetFillDirectionLeftToRight()
        BackGround.Left = 0
        BackGround.Top = 0
        BackGround.Width = Me.Width
        BackGround.Height = Me.Height

        ForeGround.Left = 0
        ForeGround.Top = 0
        ForeGround.Width = 0
        ForeGround.Height = Me.Height

        ' ForeGround starts at width 0 in front of a full BackGround, so SetValue widens it from
        ' the left edge.
        ForeGround.BringToFront()

        FillDirection = 1
    End Function

    ' Right to Left
    Public Function SetFillDirectionRightToLeft()
        BackGround.Left = 0
        BackGround.Top = 0
        BackGround.Width = Me.Width
        BackGround.Height = Me.Height

        ForeGround.Left = 0
        ForeGround.Top = 0
        ForeGround.Width = Me.Width
        ForeGround.Height = Me.Height

        ' Both boxes are full size with BackGround in front; SetValue narrows BackGround from its
        ' right side, uncovering ForeGround from the right edge leftward.
        BackGround.BringToFront()

        FillDirection = 2
    End Function

    ' Bottom to Top
    Public Function SetFillDirectionBottomToTop()
        BackGround.Left = 0
        BackGround.Top = 0
        BackGround.Width = Me.Width
        BackGround.Height = Me.Height

        ForeGround.Left = 0
        ForeGround.Top = 0
        ForeGround.Width = Me.Width
        ForeGround.Height = Me.Height

        ' BackGround is in front; SetValue shortens it from the bottom, since its top stays at 0,
        ' uncovering ForeGround from the bottom up.
        BackGround.BringToFront()

        FillDirection = 3
    End Function

    ' Top to Bottom
    Public Function SetFillDirectionTopToBottom()
        BackGround.Left = 0
        BackGround.Top = 0
        BackGround.Width = Me.Width
        BackGround.Height = Me.Height

        ForeGround.Left = 0
        ForeGround.Top = 0
        ForeGround.Width = Me.Width
        ' ForeGround starts with height 0 in front of BackGround, so SetValue makes it taller
        ' downward from the top.
        ForeGround.Height = 0

        ForeGround.BringToFront()

        FillDirection = 4
    End Function

    '
    ' SubSonicBar Del cazzo
    '
    Public Function SetValue(ByVal Value As Decimal, ByVal MaxValue As Integer)
        Dim myPercentage As Decimal
        Dim myFinalpercentage As String
        Working = True

        ' Zero returns the bar to its empty layout for the current direction; for the
        ' right-to-left and bottom-to-top directions that means BackGround covering ForeGround
        ' fully again.
        If Value = 0 Then
            If FillDirection = 1 Then
                ForeGround.Width = 0
            ElseIf FillDirection = 2 Then
                BackGround.Width = ForeGround.Width
            ElseIf FillDirection = 3 Then
                BackGround.Height = ForeGround.Height
            ElseIf FillDirection = 4 Then
                ForeGround.Height = 0
            End If

            If AutoCaption = True Then
                DrawPercentage("0", drawColor1, drawColor2)
            End If
            Exit Function
        End If

        ' Any value at or past MaxValue shows a full bar and the caption "100", so the percentage
        ' below always stays under 100. This check also comes before the division, so MaxValue 0
        ' with a nonzero value ends here.
        If Value >= MaxValue Then
            If FillDirection = 1 Then
                ForeGround.Width = BackGround.Width
            ElseIf FillDirection = 2 Then
                BackGround.Width = 0
            ElseIf FillDirection = 3 Then
                BackGround.Height = 0
            ElseIf FillDirection = 4 Then
                ForeGround.Height = BackGround.Height
            End If

            If AutoCaption = True Then
                DrawPercentage("100", drawColor1, drawColor2)
            End If
            Exit Function
        End If

        ' Example: Value 30 with MaxValue 120 gives 25.
        myPercentage = Value * 100 / MaxValue

        If FillDirection = 1 Then
            ' With BackGround 200 wide and 25 percent, ForeGround becomes 200 / 100 * 25 = 50
            ' pixels wide.
            ForeGround.Width = BackGround.Width / 100 * myPercentage
        ElseIf FillDirection = 2 Then
            ' The covering box keeps the unfilled share: 200 wide at 25 percent leaves BackGround
            ' 150 wide, showing the right 50 pixels of ForeGround.
            BackGround.Width = ForeGround.Width - (ForeGround.Width / 100 * myPercentage)
        ElseIf FillDirection = 3 Then
            BackGround.Height = ForeGround.Height - (ForeGround.Height / 100 * myPercentage)
        ElseIf FillDirection = 4 Then
            ForeGround.Height = BackGround.Height / 100 * myPercentage
        End If

        If AutoCaption = True Then
            ' The caption is cut from the text of the percentage, not rounded: 7.9 shows "7" and
            ' 45.67 shows "45".
            If myPercentage < 10 Then
                myFinalpercentage = Strings.Left(CStr(myPercentage), 1)
            Else
                myFinalpercentage = Strings.Left(CStr(myPercentage), 2)
            End If
            DrawPercentage(myFinalpercentage, drawColor1, drawColor2)
        End If
    End Function


    Public Sub SetBorderToOn()
        BackGround.BorderStyle = BorderStyle.FixedSingle
        ForeGround.BorderStyle = BorderStyle.FixedSingle
        Borders = True

        BackGround.Refresh()
        ForeGround.Refresh()
    End Sub

    Public Sub SetBorderToOff()
        BackGround.BorderStyle = BorderStyle.None
        ForeGround.BorderStyle = BorderStyle.None
        Borders = False

        BackGround.Refresh()
        ForeGround.Refresh()
    End Sub

    Private Sub SubSonicBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' While a value is shown, the box sizes are left alone so the fill is kept; otherwise both
        ' boxes are stretched to the new size and the stored size is updated.
        If Working = True Then
        Else
            BackGround.Left = 0
            BackGround.Top = 0
            BackGround.Height = Me.Height
            BackGround.Width = Me.Width

            ForeGround.Left = 0
            ForeGround.Top = 0
            ForeGround.Height = Me.Height
            ForeGround.Width = Me.Width

            MyWidth = Me.Width
            MyHeight = Me.Height
        End If
    End Sub

    Private Sub BackGround_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BackGround.Paint

        ' The outline is drawn only for the ellipse skin with borders switched on.
        If Not Shape = 2 Then Exit Sub
        If Not Borders = True Then Exit Sub

        Dim myPen As New System.Drawing.Pen(Color.Black, 5) 'Create a Black Pen (5 is the width)
        Dim myRectangle As Rectangle
        ' The ellipse is inset 5 pixels and 2 pixels narrower than the skin's clip ellipse, so the
        ' 5-pixel stroke is drawn inside the clipped area.
        myRectangle = New Rectangle(5, 5, Me.Width - 12, Me.Height - 12)

        Dim myBackGraph As Graphics = BackGround.CreateGraphics
        myBackGraph.DrawEllipse(myPen, myRectangle) 'Draw
        ' The ellipse is drawn both through a new Graphics on the box and through the paint
        ' event's Graphics.
        e.Graphics.DrawEllipse(myPen, myRectangle)
        myBackGraph.Dispose()
        myPen.Dispose()


    End Sub

    Private Sub ForeGround_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ForeGround.Paint
        If Not Shape = 2 Then Exit Sub
        If Not Borders = True Then Exit Sub

        Dim myPen As New System.Drawing.Pen(Color.Black, 5) 'Create a Black Pen (5 is the width)
        Dim myRectangle As Rectangle
        myRectangle = New Rectangle(5, 5, Me.Width - 12, Me.Height - 12)

        Dim myForeGraph As Graphics = ForeGround.CreateGraphics
        myForeGraph.DrawEllipse(myPen, myRectangle) 'Draw
        e.Graphics.DrawEllipse(myPen, myRectangle)
        myForeGraph.Dispose()
        myPen.Dispose()

    End Sub


    Public Sub MakeBackGroundGray()
        ' Grayscale needs an image to lock, so an empty box only shows a warning.
        If BackGround.Image Is Nothing Then
            MsgBox("BackGround Image should not be empty in order to convert it to GrayScale!", MsgBoxStyle.Exclamation, "SubSonicBar Control")
            Exit Sub
        Else
            ' The image is converted in place and the box is refreshed to show it; the wait cursor
            ' covers the per-pixel loop.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Grayscale(CType(BackGround.Image, Bitmap))
            BackGround.Refresh()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
        End If
    End Sub


    ''' <summary>
    ''' The scan state is kept in Shared fields, so it is common to every instance of the control
    ''' and one conversion must finish before another starts.
    ''' </summary>
    Private Shared bmData As Imaging.BitmapData
    Private Shared ptr As IntPtr
    Private Shared Red As Integer
    Private Shared Green As Integer
    Private Shared Blue As Integer
    Private Shared x As Integer
    Private Shared y As Integer
    Private Shared nOffset As Integer

    '
    ' Convert Image To GrayScale
    '
    Private Shared Function Grayscale(ByRef bmp As Bitmap) As Bitmap
        ' Attempts to convert an image to grayscale
        If bmp.PixelFormat = Imaging.PixelFormat.Format8bppIndexed Then
            ' Indexed 8-bit bitmaps are refused with a message, and the caller gets Nothing.
            MsgBox("256 colors bitmap are not supported.", _
                   MsgBoxStyle.Critical, "Error")
            Return Nothing
        End If
        ' Lock the bitmap's bits.  
        bmData = bmp.LockBits( _
               New Rectangle(0, 0, bmp.Width, bmp.Height), _
               Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        ' Get the address of the first line.
        ptr = bmData.Scan0

        ' The bits are locked as 24-bit RGB, 3 bytes per pixel, and each row is padded to Stride
        ' bytes; this is the padding skipped at the end of each row. For example, width 10 gives
        ' 30 bytes, and with a stride of 32 the offset is 2.
        nOffset = bmData.Stride - bmp.Width * 3

        Dim Gray As Byte

        ' ptr walks the buffer one pixel at a time and then jumps over the row padding, so it
        ' always points at the blue byte of pixel (x, y).
        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                ' GDI+ stores the bytes in BGR order '
                Blue = Marshal.ReadByte(ptr, 0)
                Green = Marshal.ReadByte(ptr, 1)
                Red = Marshal.ReadByte(ptr, 2)

                ' The weights add up to 1, so the result stays within 0 to 255. For example, R
                ' 200, G 100, B 50 gives 59.8 + 58.7 + 5.7 = 124.2, which becomes 124.
                Gray = CType(((0.299 * Red) + (0.587 * Green)) + (0.114 * Blue), Byte)

                ' Change color '
                Marshal.WriteByte(ptr, 0, Gray)
                Marshal.WriteByte(ptr, 1, Gray)
                Marshal.WriteByte(ptr, 2, Gray)

                ' increment
                ptr = New IntPtr(ptr.ToInt64 + 3)

            Next x
            ' Skips the padding so the next row starts at its first pixel.
            ptr = New IntPtr(ptr.ToInt64 + nOffset)
        Next y
        ' Unlock the bits.
        bmp.UnlockBits(bmData)
        ' The same bitmap is returned, with its bits already replaced.
        Return bmp
    End Function

    '
    'Make SkinShit
    '
    ' Make A Rectangle Skin
    Public Sub MakeRectangleSkin()
        ' Only the control's own Region is replaced; a Region that a custom skin put on the two
        ' boxes stays in place.
        Shape = 1

        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim myRectangle As Rectangle
        myRectangle = New Rectangle(0, 0, Me.Width, Me.Height)
        myPath.AddRectangle(myRectangle)
        Me.Region = New Region(myPath)

        BackGround.Refresh()
        ForeGround.Refresh()
    End Sub

    ' Make An Ellipse Skin
    Public Sub MakeEllipseSkin()
        Shape = 2

        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim myRectangle As Rectangle

        ' The ellipse is inset 5 pixels on each side, and the Paint outline is drawn just inside
        ' this area.
        myRectangle = New Rectangle(5, 5, Me.Width - 10, Me.Height - 10)
        myPath.AddEllipse(myRectangle)
        Me.Region = New Region(myPath)

        BackGround.Refresh()
        ForeGround.Refresh()
    End Sub

    ' Make A Custom Skin By Path
    ' THIS PORTION OF CODE IS A VERY *SLOW* CODE!
    Public Sub MakeCustomSkinByPath(ByVal ImagePath As String)
        Shape = 3

        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim myGraph As Graphics = Me.CreateGraphics
        Dim myBackGraph As Graphics = BackGround.CreateGraphics
        Dim myForeGraph As Graphics = ForeGround.CreateGraphics
        Dim SkinFile As Image = Image.FromFile(ImagePath)
        Dim SkinImage As New System.Drawing.Bitmap(SkinFile)
        ' The pixels were copied into SkinImage, so the loaded file image can be released before
        ' the scan.
        SkinFile.Dispose()

        ' The control is hidden while it is resized to the skin's size and its region is built,
        ' and borders are switched off for the skin.
        Me.Visible = False
        Application.DoEvents()
        Me.Width = SkinImage.Width
        Me.Height = SkinImage.Height
        SetBorderToOff()

        Dim AlphaColor As Color
        ' The pixel at (1, 1) is taken as the transparent colour, so the skin must be at least 2
        ' by 2 pixels, or GetPixel throws.
        AlphaColor = SkinImage.GetPixel(1, 1)

        Dim PixelX As Long
        ' Every pixel that differs from the transparent colour adds a 1 by 1 rectangle to the
        ' path, so the time grows with the number of pixels in the skin.
        For PixelX = 0 To SkinImage.Width - 1
            Dim PixelY As Long
            For PixelY = 0 To SkinImage.Height - 1
                Dim PixelColor As Color = SkinImage.GetPixel(PixelX, PixelY)
                If Not PixelColor.Equals(AlphaColor) Then
                    Dim MyRect As Rectangle = _
                     New Rectangle(PixelX, PixelY, 1, 1)
                    myPath.AddRectangle(MyRect)
                End If
            Next
        Next
        ' The control and both boxes get the same region, so the fill is clipped to the skin's
        ' shape as well.
        Me.Region = New Region(myPath)
        BackGround.Region = New Region(myPath)
        ForeGround.Region = New Region(myPath)
        myPath.Dispose()
        SkinImage.Dispose()
        myGraph.Dispose()
        myBackGraph.Dispose()
        myForeGraph.Dispose()
        Application.DoEvents()

        ' ForceInvisible lets a caller keep the control hidden after the skin is applied.
        If Not ForceInvisible = True Then
            Me.Visible = True
        End If
    End Sub

    ' Make A Custom Skin By Image
    ' THIS PORTION OF CODE IS A VERY *SLOW* CODE!
    Public Sub MakeCustomSkinImage(ByVal Image As Image)
        Shape = 3

        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim myGraph As Graphics = Me.CreateGraphics
        Dim myBackGraph As Graphics = BackGround.CreateGraphics
        Dim myForeGraph As Graphics = ForeGround.CreateGraphics
        ' The image is cast rather than copied, so it must be a Bitmap; it is not disposed here.
        Dim SkinImage As System.Drawing.Bitmap = CType(Image, System.Drawing.Bitmap)

        Me.Visible = False
        Application.DoEvents()
        Me.Width = SkinImage.Width
        Me.Height = SkinImage.Height
        SetBorderToOff()

        Dim AlphaColor As Color
        AlphaColor = SkinImage.GetPixel(1, 1)

        Dim PixelX As Long
        For PixelX = 0 To SkinImage.Width - 1
            Dim PixelY As Long
            For PixelY = 0 To SkinImage.Height - 1
                Dim PixelColor As Color = SkinImage.GetPixel(PixelX, PixelY)
                If Not PixelColor.Equals(AlphaColor) Then
                    Dim MyRect As Rectangle = _
                     New Rectangle(PixelX, PixelY, 1, 1)
                    myPath.AddRectangle(MyRect)
                End If
            Next
        Next
        Me.Region = New Region(myPath)
        BackGround.Region = New Region(myPath)
        ForeGround.Region = New Region(myPath)
        myPath.Dispose()
        myGraph.Dispose()
        myBackGraph.Dispose()
        myForeGraph.Dispose()
        Application.DoEvents()

        If Not ForceInvisible = True Then
            Me.Visible = True
        End If
    End Sub

    '
    ' AutoPercentage Display Shit
    '
    Public Sub ActivateAutoPercentage(ByVal BackColor As Color, ByVal ForeColor As Color, ByVal AutoSuffix As Boolean)
        ' These settings are only stored; the caption first appears on the next SetValue.
        AutoCaption = True
        drawColor1 = BackColor
        drawColor2 = ForeColor
        drawAutoSuffix = AutoSuffix
    End Sub
    Public Sub DeActivateAutoPercentage()
        AutoCaption = False
        ' The caption is painted outside the Paint event, so a refresh is enough to wipe it off.
        BackGround.Refresh()
        ForeGround.Refresh()
    End Sub

    ''' <summary>
    ''' The parameters have the same names as the fields, so inside this method drawColor1 and
    ''' drawColor2 are the values passed in.
    ''' </summary>
    Friend Sub DrawPercentage(ByVal drawString As String, ByVal drawColor1 As Color, ByVal drawColor2 As Color)
        Dim drawFont As New System.Drawing.Font("Arial", 12, FontStyle.Bold)
        Dim drawBrush As New System.Drawing.SolidBrush(drawColor1)
        Dim drawBrush2 As New System.Drawing.SolidBrush(drawColor2)

        Dim myY As Single
        Dim myW As Single
        Dim myH As Single

        ' The band is 24 pixels tall and centred vertically; a height of 40 gives a top of 8.
        myY = CType(Me.Height / 2 - 12, Single)
        myW = Me.Width
        myH = 24

        Dim drawRect As New System.Drawing.RectangleF(0, myY, myW, myH)
        Dim strFormat As New System.Drawing.StringFormat
        strFormat.Alignment = StringAlignment.Center

        If drawAutoSuffix = True Then
            drawString = drawString & "%"
        End If

        ' The refresh first erases the previous caption, and DoEvents lets that repaint finish
        ' before the new text is drawn.
        BackGround.Refresh()
        ForeGround.Refresh()
        Application.DoEvents()
        ' The text is drawn on both boxes, so it shows in each box's colour wherever that box is
        ' visible; any later repaint erases it.
        Dim BackGraph As Graphics = BackGround.CreateGraphics
        Dim ForeGraph As Graphics = ForeGround.CreateGraphics
        BackGraph.DrawString(drawString, drawFont, drawBrush, drawRect, strFormat)
        ForeGraph.DrawString(drawString, drawFont, drawBrush2, drawRect, strFormat)
        BackGraph.Dispose()
        ForeGraph.Dispose()
        drawFont.Dispose()
        drawBrush.Dispose()
        drawBrush2.Dispose()
        strFormat.Dispose()
        Application.DoEvents()
    End Sub

    Public IsReadyToReg As Boolean = False
    Public ForceInvisible As Boolean = False

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim KeyValue As String

        ' Reads a stored setting through the VB settings store, with a default when it is absent,
        ' and passes it to Unlock.RegMe.
        KeyValue = GetSetting("DorbeNia", "SubSonicBar", "RegKeyCode", "000")
        Unlock.RegMe(KeyValue)

        Application.DoEvents()
        ' The information message appears only when Unlock.Unlocked is not True; the timer is
        ' switched off in both branches, so the check runs once each time the timer is enabled.
        If Not Unlock.Unlocked = True Then
            Dim MyMessage As String = "Something about SubSonicBar:" & vbCrLf & vbCrLf & "FullName: SubSonicBar.dll" _
            & vbCrLf & "Release Date: " & Variables.dApp & vbCrLf & "App. Version: " & Variables.vApp & vbCrLf _
            & "Programmed By: Jalvato Dalvetor" & vbCrLf & vbCrLf & "WebSite: www.dorbenia.com"
            MsgBox(MyMessage, MsgBoxStyle.Information, "SubSonicBar")
            Timer1.Enabled = False
        Else
            Timer1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking either box shows the same information message as the timer.
    ''' </summary>
    Private Sub BackGround_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackGround.DoubleClick
        Dim MyMessage As String = "Something about SubSonicBar:" & vbCrLf & vbCrLf & "FullName: SubSonicBar.dll" _
        & vbCrLf & "Release Date: " & Variables.dApp & vbCrLf & "App. Version: " & Variables.vApp & vbCrLf _
        & "Programmed By: Jalvato Dalvetor" & vbCrLf & vbCrLf & "WebSite: www.dorbenia.com"
        MsgBox(MyMessage, MsgBoxStyle.Information, "SubSonicBar")
    End Sub


    Private Sub ForeGround_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ForeGround.DoubleClick
        Dim MyMessage As String = "Something about SubSonicBar:" & vbCrLf & vbCrLf & "FullName: SubSonicBar.dll" _
        & vbCrLf & "Release Date: " & Variables.dApp & vbCrLf & "App. Version: " & Variables.vApp & vbCrLf _
        & "Programmed By: Jalvato Dalvetor" & vbCrLf & vbCrLf & "WebSite: www.dorbenia.com"
        MsgBox(MyMessage, MsgBoxStyle.Information, "SubSonicBar")
    End Sub

End Class
