''' <summary>
''' Draws an audio waveform into picContain, with a ruler of time labels, dark shading outside a
''' start/end selection that has two draggable handles, and a moving playhead. LoadWaveform maps the
''' controller's Peaks and Times to one column per pixel, then smooths and scales the peaks and
''' renders them into ImgBackup. DrawOverlay copies ImgBackup into Img3 and adds the shading and
''' handles. DrawPlayhead copies Img3 into Img2 and adds the playhead, so an overlay must exist
''' before a playhead can appear. The mouse handlers move eInitHead, eMaxHead, startsample and
''' endsample on the shared controller object and raise events, and Timer_Tick redraws the playhead
''' during playback. Boolean eExisting* flags make a routine return early while another drawing step
''' is marked as running.
''' </summary>
Public NotInheritable Class WaveformView
    Private p As Pen = New Pen(Color.Black)
    Private pos As Point
    Private clrBack As Color
    Private g1, g2, g3 As Graphics
    Private Img, ImgBackup, Img3, Img2 As Bitmap
    Private RSamples() As Long = New Long(193) {}

    Public Delegate Sub PositionChangedHandler(ByVal p0 As Double, ByVal p1 As Object)
    Public Delegate Sub SelectionChangedHandler(ByVal p0 As Object)

    ''' <summary>
    ''' Raised on a click that misses both handles. It carries the click X scaled to a fractional
    ''' peak index, and the controller object.
    ''' </summary>
    Public Event PositionChanged As PositionChangedHandler
    ''' <summary>
    ''' Raised after each drag step that moves a handle, once the controller's heads and sample
    ''' indices have been updated.
    ''' </summary>
    Public Event SelectionChanged As SelectionChangedHandler

    ''' <summary>
    ''' Both delegates are used with Me.Invoke, so Width and Left are set on the thread that owns
    ''' the control.
    ''' </summary>
    Private Delegate Sub ResizeDelegate(ByVal pWidth As Long)
    Private Delegate Sub MoveLeftDelegate(ByVal pLeft As Long)

    Private Shared ReadOnly eDefaultFont As FontFamily = SystemFonts.DefaultFont.FontFamily
    Private f1 As Font = New Font(eDefaultFont, 9, FontStyle.Bold, GraphicsUnit.Pixel)
    Private f2 As Font = New Font(eDefaultFont, 9, FontStyle.[Regular], GraphicsUnit.Pixel)
    Private fText As Font = New Font(eDefaultFont, 12, FontStyle.Bold, GraphicsUnit.Pixel)

    Private eLastProg As Object = 0
    Private eLastPosition As Long = 0

    ''' <summary>
    ''' ExtLen holds one peak value per drawn column and ExtTimes the matching time value.
    ''' LoadWaveform gives both the same length, and a column index is also its X pixel in
    ''' ImgBackup.
    ''' </summary>
    Private ExtLen() As Integer
    Private ExtTimes() As Long
    ''' <summary>
    ''' One entry per ruler label: X is the label's left edge and Y its measured text width.
    ''' pointerPosition searches these spans.
    ''' </summary>
    Private pPos() As Point

    ''' <summary>
    ''' These flags are plain fields and not locks. Each one is set while its routine runs, and the
    ''' other routines check them and return early.
    ''' </summary>
    Private eExistingDrawing As Boolean = False
    Private eExistingMessage As Boolean = False
    Private eExistingTracking As Boolean = False
    Private eExistingScaling As Boolean = False


    Private myTimeText As String
    Private myTimeSeconds As Double

    ''' <summary>
    ''' Visible width given to LoadWaveform. DrawPlayhead compares playhead columns against it to
    ''' decide when to scroll.
    ''' </summary>
    Private myContainerWidth As Long
    Private myController As Object
    Private eDraggingStart As Boolean = False
    Private eExistingDragging As Boolean = False
    ''' <summary>
    ''' X of the mouse-down that started a drag. MouseMove ignores events at that same X.
    ''' </summary>
    Private eTrackPos As Long
    Private eExistingShifting As Boolean = False
    Private eExistingMoving As Boolean = False
    ''' <summary>
    ''' Set by StartHold. Timer_Tick clears eExistingHold once ebHoldLength milliseconds have passed
    ''' since ebHoldStart.
    ''' </summary>
    Private eExistingHold As Boolean = False
    Private ebHoldLength As Long
    Private ebHoldStart As DateTime
    Private ebTimeDifference As TimeSpan

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' After this, DrawOverlay and DrawPlayhead return early because ImgBackup is Nothing. That
    ''' lasts until LoadWaveform builds ImgBackup again.
    ''' </summary>
    Public Sub ReleaseBitmaps()
        Try

            g1 = Nothing
            g2 = Nothing
            g3 = Nothing
            Img = Nothing
            ImgBackup = Nothing
            Img3 = Nothing
            Img2 = Nothing

        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetWidth(ByVal pWidth As Long)
        Try

            Me.Width = CInt(pWidth)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The control scrolls by taking a negative Left, and the negated value is copied to the main
    ''' scrollbar only when it is below Maximum. Example: pLeft -400 with Maximum 1000 sets Value to
    ''' 400; with Maximum 300 the scrollbar is left alone.
    ''' </summary>
    Private Sub SetLeft(ByVal pLeft As Long)
        Try

            Me.Left = CInt(pLeft)
            If pLeft * -1 < AppSettings.MainInstance.myvScrollbar.Maximum Then
                AppSettings.MainInstance.myvScrollbar.Value = CInt(pLeft * -1)
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' myTimeSeconds is what Timer_Tick passes to DrawPlayhead as the playhead value.
    ''' </summary>
    Public Sub SetLabel(ByVal pTimeText As String, ByVal pSeconds As Double)
        myTimeText = pTimeText
        myTimeSeconds = pSeconds
    End Sub
    Public Sub SetPosition(ByVal pPosition As Integer)
        eLastProg = pPosition
    End Sub

    ''' <summary>
    ''' Shows pMessage centred on a white strip in place of a waveform. ImgBackup becomes an empty
    ''' bitmap, so a later DrawOverlay shades a blank strip.
    ''' </summary>
    Public Sub RenderMessage(ByVal pMessage As String, ByVal pWidthPx As Long)

        Try

            ' Returns without drawing while a waveform load, a playhead draw or an overlay draw is
            ' flagged.
            If eExistingTracking Or eExistingDrawing Then Exit Sub

            If eExistingShifting Then Exit Sub

            If eExistingMessage Then Exit Sub
            ' While this is set, Timer_Tick skips its redraw. Finally clears it whether drawing
            ' succeeds or fails.
            eExistingMessage = True

            Me.Width = CInt(pWidthPx)

            Dim BitmapDisp As New Bitmap(Me.Width, Me.Height)

            ImgBackup = New Bitmap(Me.Width, Me.Height)

            ' OGraphics is declared As Object, so Clear, MeasureString and DrawString are bound at
            ' run time.
            Dim OGraphics As Object = Graphics.FromImage(BitmapDisp)
            OGraphics.Clear(Color.White)

            Dim TextDims As New SizeF
            TextDims = OGraphics.MeasureString(pMessage, fText)

            ' Centres the text by subtracting half the measured size from half the control size.
            ' Example: width 800 and text 200 wide give X = 300.
            OGraphics.DrawString(pMessage, fText, Brushes.Chocolate, Me.Width / 2 - TextDims.Width / 2, Me.Height / 2 - TextDims.Height / 2)

            Me.picContain.Image = CType(BitmapDisp, Image)

            Exit Sub
        Catch ex As Exception

        Finally
            eExistingMessage = False
        End Try

    End Sub
    ''' <summary>
    ''' Draws original through a color matrix that multiplies R, G and B by -1 and keeps alpha. The
    ''' target is a new 32bpp RGB bitmap with the same size and resolution.
    ''' </summary>
    Private Function InvertColors(ByVal original As Image) As System.Drawing.Image
        Dim newBitmap

        Dim imgAttributes As System.Drawing.Imaging.ImageAttributes = New System.Drawing.Imaging.ImageAttributes

        Dim colorMatrix As Imaging.ColorMatrix = New Imaging.ColorMatrix(New Single()() _
  {New Single() {-1, 0, 0, 0, 0}, New Single() {0, -1, 0, 0, 0}, New Single() {0, 0, -1, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}})

        imgAttributes.SetColorMatrix(colorMatrix)

        newBitmap = New Bitmap(original.Width, original.Height, Imaging.PixelFormat.Format32bppRgb)
        newBitmap.SetResolution(original.HorizontalResolution, original.VerticalResolution)

        Dim Ograph As Graphics = Graphics.FromImage(newBitmap)
        Ograph.DrawImage(original, New Rectangle(0, 0, newBitmap.Width, newBitmap.Height), 0, 0, original.Width, original.Height, GraphicsUnit.Pixel, imgAttributes)

        'dispose the Graphics object
        Ograph.Dispose()
        imgAttributes.Dispose()
        Return CType(newBitmap, Image)
    End Function

    ''' <summary>
    ''' Rebuilds Img3 from ImgBackup with 120-alpha black shading left of the start column and right
    ''' of the end column. When pExists is true it also adds dotted orange guide lines and the two
    ''' handle images from imgDraw. The result is shown and becomes the base that DrawPlayhead
    ''' copies.
    ''' </summary>
    Public Sub DrawOverlay(ByVal pExists As Boolean)
        Dim GOImages As Graphics
        Dim eInt As Integer
        Dim position As New PointF
        Dim gRightRect As Rectangle

        ' A call made while another one draws leaves before the Try, so its Finally does not clear
        ' the other call's flag.
        If eExistingShifting Then Exit Sub
        Try
            Dim cRight As Color
            Dim pRight As SolidBrush
            Dim cLeft As Color
            Dim pLeft As SolidBrush
            Dim Pen2 As Pen
            Dim OldImage As Bitmap

            eExistingShifting = True
            ' The flag is set before this check, so leaving here still runs Finally and clears it.
            If ImgBackup Is Nothing Then Exit Sub

            ' An end head below -29 lies before column 0, so it is reset to the right-edge value
            ' Width - 29.
            If myController.eMaxHead < -29 Then
                myController.eMaxHead = Me.Width - 29
            End If

            ' Keeps the bitmap being shown so it is disposed only after picContain has the new
            ' one.
            OldImage = Img3
            Img3 = Nothing
            Img3 = New Bitmap(Me.Width, Me.Height)

            GOImages = Graphics.FromImage(Img3)

            position.X = 0 : position.Y = 0
            GOImages.DrawImage(ImgBackup, position)

            'draw bars
            If myController.eInitHead > -29 Then

                ' A head's column is its stored value plus 29. A start head of -29 marks column 0
                ' and this block is skipped; eInitHead 71 shades columns 0 to 99.
                eInt = myController.eInitHead + 29

                gRightRect.X = 0
                gRightRect.Y = 0
                gRightRect.Width = eInt
                gRightRect.Height = Me.Height
                cRight = Color.FromArgb(120, Color.Black)
                pRight = New SolidBrush(cRight)
                GOImages.FillRectangle(pRight, gRightRect)
                pRight.Dispose()
            End If

            ' Clamping the end head to Width - 29 keeps its column, eMaxHead + 29, at or below
            ' Width.
            If myController.eMaxHead >= Me.Width - 29 Then
                myController.eMaxHead = Me.Width - 29
            End If

            eInt = myController.eMaxHead

            If myController.eMaxHead < Me.Width Then

                ' Shading starts at the end column. Example: Width 800 and eMaxHead 671 cover X
                ' 700 to 799.
                gRightRect.X = eInt + 29
                gRightRect.Y = 0
                gRightRect.Width = Me.Width - (eInt + 29)
                gRightRect.Height = Me.Height
                cLeft = Color.FromArgb(120, Color.Black)
                pLeft = New SolidBrush(cLeft)
                GOImages.FillRectangle(pLeft, gRightRect)
                pLeft.Dispose()
            End If

            If pExists Then
                'draw line
                Pen2 = New Pen(Color.Orange, 2)
                Pen2.DashStyle = Drawing2D.DashStyle.Dot
                ' The start guide runs from Y 33 to the bottom and the end guide from Y 13 to
                ' Height - 38. These match the vertical bands that CheckTrackHead and CheckTrack
                ' test.
                GOImages.DrawLine(Pen2, myController.eInitHead + 29, 33, myController.eInitHead + 29, Me.Height)

                GOImages.DrawLine(Pen2, myController.eMaxHead + 29, 13, myController.eMaxHead + 29, Me.Height - 38)
                Pen2.Dispose()

                'draw sign..
                GOImages.DrawImage(Me.imgDraw.Images(0), myController.eInitHead, 13)
                GOImages.DrawImage(Me.imgDraw.Images(1), myController.eMaxHead, Me.Height - 38)
            End If

            GOImages.Dispose()
            Me.picContain.Image = CType(Img3, Image)
            ' The previous overlay is no longer shown once the new one is.
            If OldImage IsNot Nothing Then OldImage.Dispose()

            System.GC.Collect()

        Catch ex As Exception

        Finally
            eExistingShifting = False
        End Try
    End Sub
    Public Sub HandleLabelUpdate(ByVal pText As String)

    End Sub

    ''' <summary>
    ''' Copies Img3 onto a fresh white Img2 and finds the playhead column from ExtTimes and
    ''' pSeconds. If needed it scrolls the control so that column stays in view, then draws the
    ''' line, pText and a marker at the top, and shows Img2. If no column reaches pSeconds, Img2 is
    ''' shown with no playhead.
    ''' </summary>
    Public Sub DrawPlayhead(ByVal pText As String, ByVal pSeconds As Double)
        ' GOImages is Object, so its drawing calls are resolved at run time.
        Dim GOImages As Object
        Dim position As New PointF
        Dim bThePos As Point
        Dim p As Pen
        Dim TextDims As SizeF

        Try
            ' Returns while LoadWaveform or DrawOverlay is flagged, so Img3 is not copied while it
            ' is being replaced.
            If eExistingDrawing Or eExistingScaling Then Exit Sub
            If eExistingShifting Then Exit Sub
            If eExistingDrawing Then Exit Sub

            If ImgBackup Is Nothing Then Exit Sub
            ' Img3 comes only from DrawOverlay, so until that has run there is no base to draw on.
            If Img3 Is Nothing Then Exit Sub

            Img2 = New Bitmap(Me.Width, Me.Height)
            GOImages = Graphics.FromImage(Img2)
            GOImages.Clear(Color.White)

            position.X = 0 : position.Y = 0
            GOImages.DrawImage(Img3, position)

            ' ExtTimes is filled by LoadWaveform. Before that, GetLength throws here and the Catch
            ' leaves the picture unchanged.
            For ebIndex As Integer = 0 To ExtTimes.GetLength(0) - 1

                ' The playhead is the first column whose time / 1000 reaches pSeconds. Only that
                ' column is drawn, then the loop exits.
                If ExtTimes(ebIndex) / 1000 >= pSeconds Then

                    TextDims = New SizeF
                    TextDims = GOImages.MeasureString(pText, f1)

                    If Not eExistingHold And AppSettings.MainInstance.isPlaying() Then
                        If AppSettings.MainInstance IsNot Nothing Then
                            ' Auto-scroll is skipped while a StartHold period is running. Past
                            ' that, it shifts the control left so the playhead column sits near
                            ' myContainerWidth - 50.
                            If ebIndex > myContainerWidth Then
                                If Me.Left + ebIndex > myContainerWidth - 50 Then
                                    ' difference is made positive before use. It decides whether
                                    ' the scroll happens in one jump or in steps.
                                    Dim difference As Long = Me.Left + ebIndex - myContainerWidth - 50
                                    If difference < 0 Then difference = difference * -1
                                    Dim i As Integer = 1
                                    Dim targetPosition As Long
                                    targetPosition = ebIndex * -1 + myContainerWidth - 50
                                    targetPosition = targetPosition + difference
                                    ' Larger gaps are covered by repeated SetLeft calls in steps
                                    ' of 600, 60 or 8 px, each followed by picContain.Update.
                                    ' Example: container 1000, Left 0, column 1700 give difference
                                    ' 650, target -100, and Left steps by 60 from -101 to -701.
                                    If difference > 3000 Then
                                        Do Until i >= difference
                                            Me.Invoke(New MoveLeftDelegate(AddressOf SetLeft), targetPosition - i)
                                            picContain.Update()
                                            i = i + 600
                                        Loop
                                    ElseIf difference > 500 Then
                                        Do Until i >= difference
                                            Me.Invoke(New MoveLeftDelegate(AddressOf SetLeft), targetPosition - i)
                                            picContain.Update()
                                            i = i + 60
                                        Loop
                                    ElseIf difference > 150 Then
                                        Do Until i >= difference
                                            Me.Invoke(New MoveLeftDelegate(AddressOf SetLeft), targetPosition - i)
                                            picContain.Update()
                                            i = i + 8
                                        Loop
                                    Else
                                        ' Small gaps use one jump. Example: container 1000, Left
                                        ' 0, column 1200 give difference 150 and Left -250, which
                                        ' puts the column at X 950.
                                        Me.Invoke(New MoveLeftDelegate(AddressOf SetLeft), ebIndex * -1 + myContainerWidth - 50)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The line runs from Y 13 to Height - 18 at the column. The text is drawn to
                    ' its right, with its bottom edge at Height - 18.
                    p = New Pen(Color.FromArgb(120, 0, 0, 0), 2)
                    'draw on time
                    GOImages.DrawLine(p, ebIndex, 13, ebIndex, Me.Height - 18)

                    'draw text
                    GOImages.DrawString(pText, f1, Brushes.Black, ebIndex, CSng(Me.Height - 18 - TextDims.Height))

                    'display triangle
                    bThePos = pointerPosition(ebIndex)
                    If bThePos.X >= 0 Then
                        GOImages.DrawLine(p, bThePos.X, 1, bThePos.Y, 11)
                    Else
                        ' Outside any label span, a short line and a gray bar 2 px wide, from Y 2
                        ' to 11, mark the column in the label strip.
                        GOImages.DrawLine(p, ebIndex - 2, 1, 4, 11)
                        GOImages.FillRectangle(Brushes.DarkGray, ebIndex - 1, 2, 2, 9)
                    End If

                    Exit For
                End If

            Next
            Me.picContain.Image = CType(Img2, Image)

            ' Only the field is cleared; picContain still holds the image it was given.
            Img2 = Nothing

        Catch ex As Exception

        Finally
            eExistingTracking = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first pPos span that strictly contains pColumn, or (-1, -1) if none does.
    ''' Example: a label at X 100 and 30 wide matches columns 101 to 129, while 100 and 130 give
    ''' (-1, -1).
    ''' </summary>
    Private Function pointerPosition(ByVal pColumn As Long) As Point

        Dim labelSpan As Point
        labelSpan.X = -1 : labelSpan.Y = -1

        For i As Integer = 0 To pPos.GetLength(0) - 1
            If pColumn > pPos(i).X And pColumn < pPos(i).X + pPos(i).Y Then
                labelSpan = pPos(i)
                Exit For
            End If
        Next

        Return labelSpan

    End Function

    ''' <summary>
    ''' Reads the controller's Peaks and Times and maps them to columns, then smooths and scales the
    ''' peaks. It draws the ruler and mirrored bars into ImgBackup and places both handles from
    ''' startsample and endsample. Last it draws the overlay and the playhead. Any exception is
    ''' swallowed, and eExistingDrawing is cleared in Finally.
    ''' </summary>
    Public Sub LoadWaveform(ByVal eController As Object, ByVal pMaxColumns As Long, ByVal pContainerWidth As Long)
        Try

            Dim heights() As Double
            Dim i As Integer
            Dim maximum As Double
            Dim pValue As Long

            myContainerWidth = pContainerWidth

            myController = eController

            ' Makes RenderMessage, DrawPlayhead and Timer_Tick return early while the backing
            ' bitmap is rebuilt.
            eExistingDrawing = True

            If pMaxColumns > 32767 Then pMaxColumns = 32767
            Dim pTargetLen As Long = pMaxColumns

            ReDim ExtLen(myController.myWaveform.Peaks.GetLength(0) - 1)
            ReDim ExtTimes(myController.myWaveform.Peaks.GetLength(0) - 1)

            Dim samplesPerPixel As Double = 1
            Dim peakUpperBound As Long = myController.myWaveform.Peaks.GetLength(0) - 1

            ' With more peaks than columns, the control width is kept and peaks are sampled at a
            ' fixed stride. Example: upper bound 10000 and 2000 columns give stride 5 and 2001
            ' columns, and the last column reads index 10000.
            If peakUpperBound > pTargetLen Then
                ImgBackup = New Bitmap(Me.Width, Me.Height)

                ReDim ExtLen(0)

                ReDim ExtLen(CInt(pTargetLen))
                ReDim ExtTimes(CInt(pTargetLen))

                samplesPerPixel = peakUpperBound / pTargetLen

                For i = 0 To CInt(pTargetLen)

                    ' i * samplesPerPixel is a Double, and it is rounded to an integer when used
                    ' as an array index.
                    ExtLen(i) = myController.myWaveform.Peaks(i * samplesPerPixel)
                    ExtTimes(i) = myController.myWaveform.Times(i * samplesPerPixel)

                Next
            Else
                ' With no more peaks than columns, each peak gets its own column and the control
                ' is resized to the peak upper bound.
                pMaxColumns = peakUpperBound
                pTargetLen = peakUpperBound
                Dim pWidth As Integer = CInt(pTargetLen)
                ImgBackup = New Bitmap(pWidth, Me.Height)
                Me.Invoke(New ResizeDelegate(AddressOf SetWidth), pWidth)
                For i = 0 To CInt(peakUpperBound)
                    ExtTimes(i) = myController.myWaveform.Times(i)
                    ExtLen(i) = myController.myWaveform.Peaks(i)
                Next
            End If

            'If it's less than 3 samples, ignore the filter
            If ExtLen.GetLength(0) - 1 <= 2 Then GoTo DrawSamples
            'Make Sample 0 = the average of Samples (0 and 1)
            ExtLen(0) = CInt(ExtLen(0) / 2 + ExtLen(1) / 2)

            'Average out each Sample value with it's neighbors
            'We ignore the ends
            For i = 1 To ExtLen.GetLength(0) - 2
                ' The loop overwrites ExtLen in place, so each average uses the already smoothed
                ' left neighbour. Example: 0, 30, 60, 90 becomes 15, 35, 62, 76.
                ExtLen(i) = CInt(ExtLen(i - 1) / 3 + ExtLen(i) / 3 + ExtLen(i + 1) / 3)
            Next

            ExtLen(ExtLen.GetLength(0) - 1) = CInt(ExtLen(ExtLen.GetLength(0) - 2) / 2 + ExtLen(ExtLen.GetLength(0) - 1) / 2)

DrawSamples:

            'An array for tracking the frequencies of the sample values
            Dim sampleCounts(256) As Integer
            'Track the maximum sample value while counting frequencies
            maximum = 1
            ' maximum starts at 1, so all-zero or negative input still leaves a positive ceiling.
            For i = 0 To ExtLen.GetLength(0) - 1
                If ExtLen(i) > maximum Then maximum = ExtLen(i)
            Next
            ' The ceiling search below indexes sampleCounts, so it starts at the top bucket at most.
            If maximum > 255 Then maximum = 255

            Dim level As Integer
            ' Levels are clamped to 0..255 and counted in a 257-slot histogram, so any peak above
            ' 255 is counted in bucket 255.
            For i = 0 To ExtLen.GetLength(0) - 1
                'Make sure the sample can index into our array
                level = ExtLen(i)
                If level < 0 Then
                    level = 0
                ElseIf level > 255 Then
                    level = 255
                End If

                If level > maximum Then maximum = level

                'Count it
                sampleCounts(level) += 1
            Next

            'Find the 5th percentile
            Dim fifthPercentile As Double = 0
            Dim runningTotal As Integer = 0
            ' Buckets are added from the bottom until the running count reaches one twentieth of
            ' (column count - 1). With 2001 columns the target is 100. fifthPercentile ends one
            ' past the last bucket added.
            Dim fifthPercentileSampleCount As Integer = CInt((ExtLen.GetLength(0) - 1) / 20)
            While fifthPercentile < 255 And runningTotal < fifthPercentileSampleCount
                runningTotal += sampleCounts(CInt(fifthPercentile))
                fifthPercentile += 1
            End While

            'Find the 95th percentile
            runningTotal = 0
            ' Walks the ceiling down from maximum, stopping at 2, until one hundredth of (column
            ' count - 1) has been counted from the top. With 2001 columns that is 20.
            While maximum > 2 And runningTotal < (ExtLen.GetLength(0) - 1) / 100
                runningTotal += sampleCounts(CInt(maximum))
                maximum -= 1
            End While

            'This is our sample scalar
            ReDim heights(ExtLen.GetLength(0) - 1)

            Dim difference As Double

            difference = (maximum - fifthPercentile)

            If difference = 0 Then difference = 1
            ' Each value is placed between fifthPercentile (0) and maximum (1), clamped to that
            ' range, and squared. A value half-way up therefore gets height 0.25. A zero span was
            ' replaced by 1 so the division cannot fail.
            For i = 0 To ExtLen.GetLength(0) - 1
                Dim Scaled As Double
                Scaled = (ExtLen(i) - fifthPercentile) / difference
                If Scaled < 0 Then Scaled = 0
                If Scaled > 1 Then Scaled = 1

                'Set the sample to it's scalar
                heights(i) = Scaled * Scaled
            Next

            'Time to draw it.

            g3 = Graphics.FromImage(ImgBackup)
            ' ImgBackup is cleared to white before drawing, and g3 stays assigned to it after this
            ' method ends.
            g3.Clear(Color.White)
            g3.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            Dim sampleCount As Long = myController.myWaveform.SampleCount

            If sampleCount > 250 Then sampleCount = 256

            Dim nextLabelSecond As Integer = 0
            ' h is half the band left after the 11 px top label strip and an 18 px bottom margin.
            ' Example: Height 129 gives h = 50.
            Dim h As Long = CLng((Me.Height - 18 - 11) / 2)
            g3.DrawRectangle(Pens.Beige, 0, 0, (Me.Width), 11)

            ReDim pPos(0)
            Dim pIndex As Long = 0

            For i = 0 To ExtLen.GetLength(0) - 1

                ' A label is drawn once the column's time / 1000 passes nextLabelSecond, and then
                ' nextLabelSecond jumps ahead by a step. This leaves labels spaced by that step
                ' rather than one per column.
                Dim columnSecond As Long = CLng(ExtTimes(i) / 1000)
                If columnSecond > nextLabelSecond Then
                    'draw time
                    Dim linePen As New Pen(Color.FromArgb(100, 0, 0, 0), 1)
                    If i > 0 Then g3.DrawLine(linePen, i, 16, i, Me.Height - 23)
                    Dim MyString As String
                    If myController.myWaveform.DurationSeconds >= 3600 Then
                        MyString = AppSettings.FormatDuration(nextLabelSecond)
                    Else
                        MyString = AppSettings.FormatMinutesSeconds(nextLabelSecond)
                    End If

                    Dim eWidthNew As System.Drawing.SizeF
                    eWidthNew = New SizeF
                    eWidthNew = g3.MeasureString(MyString, f1)

                    Dim placementNew As Long
                    ' Labels at the first and last column start at i + 1, so they stay inside the
                    ' bitmap. Other labels are centred on their column.
                    If i = 0 Or i = ExtLen.GetLength(0) - 1 Then
                        placementNew = i + 1
                    Else
                        placementNew = CLng(i - eWidthNew.Width / 2)
                    End If

                    g3.DrawString(MyString, f1, Brushes.Black, placementNew, 1)

                    ' Each label's left X and width are appended to pPos so pointerPosition can
                    ' find them.
                    ReDim Preserve pPos(pIndex)
                    pPos(pIndex).X = CInt(placementNew)
                    pPos(pIndex).Y = CInt(eWidthNew.Width)

                    pIndex += 1

                    ' The gap to the next label depends on the stride and on whether TimeFormat
                    ' starts with "ss:". Stride 1 gives 10 s with "ss:" and 5 s without. Stride 10
                    ' gives 25 s with "ss:", and 5 * 10 / 3 rounded to 17 s without.
                    If samplesPerPixel > 5 Then
                        If Mid(myController.TimeFormat, 1, 3) = "ss:" Then
                            nextLabelSecond = CInt(nextLabelSecond + 5 * (samplesPerPixel / 2))
                        Else
                            nextLabelSecond = CInt(nextLabelSecond + 5 * (samplesPerPixel / 3))
                        End If
                    Else
                        If Mid(myController.TimeFormat, 1, 3) = "ss:" Then
                            nextLabelSecond = CInt(nextLabelSecond + samplesPerPixel * 10)
                        Else
                            nextLabelSecond = CInt(nextLabelSecond + samplesPerPixel * 5)
                        End If

                    End If
                End If


                ' Each column is a bar mirrored about Y = h + 11, reaching last pixels up and
                ' down. Example: Height 129, h 50, height 0.36 give last 18 and a bar from Y 43 to
                ' 79.
                Dim last As Long = CLng(h * heights(i))
                'green

                'make it negative - we're displaying upside-down
                Dim t As Pen = New Pen(Color.FromArgb(160, 0, 128, 110), 1)

                g3.DrawLine(t, i, h + 11 - last, i, h + 11)
                g3.DrawLine(t, i, h + 11, i, Me.Height - 18 - (h - last))

            Next

            If myController.startsample < 0 Then
                myController.startsample = 0
            End If

            ' Handle positions are stored 29 px left of the column they mark. The start head goes
            ' to the first column whose time is at or after the time of startsample.
            For i = 0 To ExtLen.GetLength(0) - 1
                ' If no column reaches startsample's time, eInitHead keeps its previous value.
                If ExtTimes(i) >= myController.myWaveform.Times(myController.startsample) Then
                    myController.eInitHead = i - 29
                    Exit For
                End If
            Next

            ' Negative endsample puts the end head on the last column. Otherwise the index is
            ' capped below the last Times entry and moved back past entries with non-positive
            ' times.
            If myController.endsample >= 0 Then

                If myController.endsample > myController.myWaveform.Times.GetUpperBound(0) - 1 Then
                    myController.endsample = myController.myWaveform.Times.GetUpperBound(0) - 1
                End If

                pValue = myController.myWaveform.Times(myController.endsample)
                While pValue <= 0
                    myController.endsample = myController.endsample - 1
                    pValue = myController.myWaveform.Times(myController.endsample)
                End While

                Dim stepsFromEnd As Integer = 1
                ' Finds the last column with a positive time. Example: if the final two ExtTimes
                ' are 0, stepsFromEnd stops at 3.
                pValue = ExtTimes(ExtLen.GetLength(0) - stepsFromEnd)
                While pValue <= 0
                    stepsFromEnd += 1
                    pValue = ExtTimes(ExtLen.GetLength(0) - stepsFromEnd)
                End While

                ' An endsample time at or past that column puts the end head there. Otherwise the
                ' first column whose time reaches the endsample time is used.
                If myController.myWaveform.Times(myController.endsample) >= ExtTimes(ExtLen.GetLength(0) - stepsFromEnd) Then
                    myController.eMaxHead = ExtLen.GetLength(0) - stepsFromEnd - 29

                Else

                    For i = 0 To ExtLen.GetLength(0) - 1
                        If myController.endsample <= myController.myWaveform.Times.GetUpperBound(0) Then

                            If ExtTimes(i) >= myController.myWaveform.Times(myController.endsample) Then

                                myController.eMaxHead = i - 29
                                Exit For

                            End If
                        End If
                    Next

                End If
            Else
                myController.eMaxHead = ExtLen.GetLength(0) - 1 - 29
            End If

            Me.picContain.Image = CType(ImgBackup, Image)

            ' The overlay (shading and handles) is drawn first, so that DrawPlayhead can put the
            ' playhead and its time on top of it.
            DrawOverlay(True)

            System.Threading.Thread.Sleep(100)

            ' The flag is cleared before the call because DrawPlayhead returns at once while
            ' eExistingDrawing is set.
            eExistingDrawing = False
            DrawPlayhead(myTimeText, myTimeSeconds)
            Exit Sub

        Catch ex As Exception

        Finally
            eExistingDrawing = False
        End Try
    End Sub

    Private Sub picContain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picContain.MouseDown
        Try
            Dim pClickLoc As Long
            Dim pClickPercent, oClickPercent As Double
            If AppSettings.MainInstance IsNot Nothing Then
                ' Clicks are ignored while the main list is empty or a conversion is running.
                If AppSettings.MainInstance.myListBox.Items.Count = 0 Then Exit Sub
                If AppSettings.MainInstance.mIsConverting Then Exit Sub
            End If
            pClickLoc = e.X
            pClickPercent = pClickLoc


            ' The click X becomes a fraction of the width, scaled to a peak index. Example: Width
            ' 1000, 5001 peaks and X 250 give 1250.
            oClickPercent = (pClickPercent / Me.Width)

            oClickPercent = oClickPercent * (myController.myWaveform.Peaks.GetLength(0) - 1)

            ' A hit on a handle starts a drag, which is refused while playing. Any other click is
            ' reported as a seek position. eDraggingStart records whether the start handle was hit.
            If CheckTrackHead(e.X, e.Y) Or CheckTrack(e.X, e.Y) Then
                If AppSettings.MainInstance.isPlaying() Then Exit Sub
                eExistingDragging = True
                eDraggingStart = CheckTrackHead(e.X, e.Y)
                eTrackPos = e.X

            Else
                RaiseEvent PositionChanged(oClickPercent, myController)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The hit box spans X from eInitHead to eInitHead + 58, which is 29 px either side of the
    ''' start column, and Y from 13 to 33.
    ''' </summary>
    Private Function CheckTrackHead(ByVal eX As Long, ByVal eY As Long) As Boolean
        Dim eStatus As Boolean = False
        If eX >= myController.eInitHead And eX <= myController.eInitHead + 58 Then
            If eY >= 13 And eY <= 33 Then
                eStatus = True
            End If
        End If
        Return eStatus
    End Function

    ''' <summary>
    ''' Covers the leftmost 10 px of the start handle's hit box.
    ''' </summary>
    Private Function CheckTrackHeadSign(ByVal eX As Long, ByVal eY As Long) As Boolean
        Dim eStatus As Boolean = False
        If eX >= myController.eInitHead And eX <= myController.eInitHead + 10 Then
            If eY >= 13 And eY <= 33 Then
                eStatus = True
            End If
        End If
        Return eStatus
    End Function

    ''' <summary>
    ''' Covers the rightmost 10 px of the start handle's hit box.
    ''' </summary>
    Private Function CheckTrackHeadEnd(ByVal eX As Long, ByVal eY As Long) As Boolean
        Dim eStatus As Boolean = False
        If eX <= myController.eInitHead + 58 And eX >= myController.eInitHead + 48 Then
            If eY >= 13 And eY <= 33 Then
                eStatus = True
            End If
        End If
        Return eStatus
    End Function

    ''' <summary>
    ''' The same 58 px wide box around the end column, spanning Y from Height - 38 to Height - 18.
    ''' </summary>
    Private Function CheckTrack(ByVal eX As Long, ByVal eY As Long) As Boolean
        Dim eStatus As Boolean = False
        If eX >= myController.eMaxHead And eX <= myController.eMaxHead + 58 Then
            If eY >= Me.Height - 38 And eY <= Me.Height - 38 + 20 Then
                eStatus = True
            End If
        End If
        Return eStatus
    End Function

    Private Sub picContain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picContain.MouseMove
        Dim pClickLoc As Long
        Dim pClickPercent, oClickPercent As Double

        If AppSettings.MainInstance IsNot Nothing Then
            If AppSettings.MainInstance.myListBox.Items.Count = 0 Then Exit Sub
        End If

        ' Move events that arrive while one is still being handled are dropped.
        If eExistingMoving Then Exit Sub

        eExistingMoving = True

        If eExistingDragging Then
            pClickLoc = e.X
            pClickPercent = pClickLoc


            oClickPercent = (pClickPercent / Me.Width)

            oClickPercent = oClickPercent * (myController.myWaveform.Peaks.GetLength(0) - 1)

            If eTrackPos <> e.X Then

                If eDraggingStart Then 'Left button pressed was used for event

                    ' X is clamped to 0..Width, so eInitHead stays within -29..Width - 29.
                    ' Example: X 900 on width 800 gives 771.
                    If e.X - 29 < -29 Then
                        myController.eInitHead = -29
                    ElseIf e.X > Me.Width Then
                        myController.eInitHead = Me.Width - 29
                    Else
                        myController.eInitHead = e.X - 29
                    End If

                    ' A start dragged past the end pushes the end head along with it. endsample
                    ' then takes the pointer's peak index, as startsample does.
                    If myController.eInitHead > myController.eMaxHead Then
                        myController.eMaxHead = myController.eInitHead
                        myController.endsample = oClickPercent
                    End If
                    myController.startsample = oClickPercent

                    DrawOverlay(True)
                Else
                    ' Uses the same clamp as the start handle, applied to eMaxHead.
                    If e.X - 29 < -29 Then
                        myController.eMaxHead = -29
                    ElseIf e.X > Me.Width Then
                        myController.eMaxHead = Me.Width - 29
                    Else
                        myController.eMaxHead = e.X - 29
                    End If

                    ' The end cannot be dragged before the start. It snaps to the start and
                    ' endsample returns to the start position.
                    If myController.eMaxHead < myController.eInitHead Then
                        myController.eMaxHead = myController.eInitHead
                        myController.endsample = myController.startsample
                    Else
                        myController.endsample = oClickPercent
                    End If

                    DrawOverlay(True)


                End If

                ' Raised once per move that changes X, after the overlay has been redrawn.
                RaiseEvent SelectionChanged(myController)

            End If
        End If

        eExistingMoving = False
    End Sub

    Private Sub picContain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picContain.MouseUp
        eExistingDragging = False
    End Sub

    Private Sub picContain_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picContain.MouseLeave
        eExistingDragging = False
    End Sub

    ''' <summary>
    ''' The hold countdown runs before the early exits, so a hold still expires while drawing is
    ''' flagged and the redraw is skipped.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Try
            If eExistingHold Then
                ebTimeDifference = Now.Subtract(ebHoldStart)
                If ebTimeDifference.TotalMilliseconds >= ebHoldLength Then
                    eExistingHold = False
                End If
            End If


            If eExistingTracking Or eExistingDrawing Then Exit Sub
            If eExistingShifting Then Exit Sub
            If eExistingMessage Then Exit Sub

            If AppSettings.MainInstance Is Nothing Then Exit Sub


            ' The playhead is redrawn only during playback, using the values last given to
            ' SetLabel.
            If AppSettings.MainInstance.isPlaying() Then
                DrawPlayhead(myTimeText, myTimeSeconds)
                System.GC.Collect()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Suspends auto-scroll in DrawPlayhead for peLen milliseconds from now.
    ''' </summary>
    Public Sub StartHold(ByVal peLen As Long)
        ebHoldStart = Now
        eExistingHold = True
        ebHoldLength = peLen
    End Sub
    ''' <summary>
    ''' Places both handles again from the controller's startsample and endsample, using the current
    ''' ExtTimes columns without rebuilding the waveform. It then redraws the overlay and the
    ''' playhead.
    ''' </summary>
    Public Sub UpdateTimelineIndex()
        Dim index2 As Integer
        Try

            If myController.startsample < 0 Then
                myController.startsample = 0
            End If

            ' Caps startsample to the last Times index before looking up the column for the
            ' start head.
            For index2 = 0 To ExtLen.GetLength(0) - 1
                If myController.startsample > myController.myWaveform.Times.Length - 1 Then
                    myController.startsample = myController.myWaveform.Times.Length - 1
                End If

                ' If no column reaches that time, eInitHead keeps its previous value.
                If ExtTimes(index2) >= myController.myWaveform.Times(myController.startsample) Then

                    myController.eInitHead = index2 - 29
                    Exit For

                End If
            Next index2

            ' eMaxHead is recomputed only when endsample is above zero.
            If myController.endsample > 0 Then

                If myController.endsample > myController.myWaveform.Times.Length - 1 Then
                    myController.endsample = myController.myWaveform.Times.Length - 1
                End If

                For index2 = 0 To ExtLen.GetLength(0) - 1
                    ' As with the start head, eMaxHead stays unchanged when no column reaches the
                    ' endsample time.
                    If ExtTimes(index2) >= myController.myWaveform.Times(myController.endsample) Then

                        myController.eMaxHead = index2 - 29
                        Exit For

                    End If
                Next index2

            End If

            ' The handles are drawn again at their new columns, with the playhead on top.
            DrawOverlay(True)
            DrawPlayhead(myTimeText, myTimeSeconds)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub picContain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picContain.Click

    End Sub
End Class
