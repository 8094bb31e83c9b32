Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Enc
Imports Un4seen.BassAsio
Imports System.Threading
Imports System.Runtime.InteropServices

Public Class drawGain


    Dim P As New Pen(Color.Black)
    Dim AvPoint As Point
    Dim PrecColor As Color
    Dim g As Graphics
    Dim Graf2 As Graphics
    Dim GrafFond As Graphics
    ''' <summary>
    ''' Bitmap layers in order: bmpFond holds the graph and ruler from drawNow, bmpFondMarkers is
    ''' bmpFond plus selection shading and markers, and bmp01 is the frame with the play line that
    ''' drawPlayPosition shows.
    ''' </summary>
    Dim Bitmap_ As Bitmap
    Dim bmpFond As Bitmap
    Dim bmpFondMarkers As Bitmap
    Dim bmp01 As Bitmap
    Const maxValues As Integer = 193
    Dim myPoints(maxValues) As Long
    Dim the_font As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Pixel)
    Dim the_font2 As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)
    Dim the_fontDrawing As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
    Dim myMode As Object = 0
    Dim fakePosition As Long = 0
    ''' <summary>
    ''' One entry per drawn pixel column: smoothedGains holds the gain and timePos holds the frame
    ''' time in milliseconds, since drawPlayPosition divides it by 1000 to compare with seconds.
    ''' </summary>
    Dim smoothedGains As Integer()
    Dim timePos As Long()
    ''' <summary>
    ''' Each ruler label's span, reusing Point: X is the label's left pixel and Y is its width.
    ''' getCollisionX reads it.
    ''' </summary>
    Dim pointsTimeLine As Point()
    ''' <summary>
    ''' Set for the whole of drawNow. drawMessage, drawPlayPosition and Timer_Tick return at once
    ''' while it is True.
    ''' </summary>
    Dim RAWDRAWING As Boolean = False
    Dim DRAWINGMESSAGE As Boolean = False
    Dim DRAWPLAYPOSITIONB As Boolean = False
    Dim DRAWPLAYMESSGAENB As Boolean = False
    ''' <summary>
    ''' The last play text and position in seconds passed to setTimeInfo, redrawn by Timer_Tick and
    ''' at the end of drawNow.
    ''' </summary>
    Dim mTimeStr As String
    Dim mTime As Double
    ''' <summary>
    ''' The first argument is a fractional frame index, not a percent: e.X / Width * (frame count -
    ''' 1). For example, a click at x 250 on a 500-pixel control with 1001 frames gives 500.
    ''' </summary>
    Public Event clickOn(ByVal percent As Double, ByVal myDemux As Object)
    Public Event OnChangeStartEnd(ByVal myDemux As Object)
    ''' <summary>
    ''' The visible container's width in pixels, stored by drawNow and used for auto-scrolling in
    ''' drawPlayPosition.
    ''' </summary>
    Dim mContainerWidth As Int64

    ''' <summary>
    ''' Drops the references to the graphics and bitmap layers without calling Dispose on them.
    ''' </summary>
    Public Sub release()
        Try
            g = Nothing
            Graf2 = Nothing
            GrafFond = Nothing
            Bitmap_ = Nothing
            bmpFond = Nothing
            bmpFondMarkers = Nothing
            bmp01 = Nothing
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Used with Me.Invoke so that changeLeft runs on the thread that owns the control.
    ''' </summary>
    Private Delegate Sub deleg1(ByVal donnee As Long)
    Private Sub changeWidth(ByVal donnee As Long)
        Try
            Me.Width = donnee
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The graph scrolls inside its container by making Left negative. The scrollbar gets the
    ''' positive offset, so Left -1200 sets scrolldraw to 1200, but only when that is below the
    ''' scrollbar's Maximum.
    ''' </summary>
    Private Sub changeLeft(ByVal donnee As Long)
        Try
            Me.Left = donnee
            If donnee * -1 < myMain.scrolldraw.Maximum Then
                myMain.scrolldraw.Value = donnee * -1
            End If

        Catch ex As Exception
        End Try
    End Sub


    Public Sub setTimeInfo(ByVal str As String, ByVal tm As Double)
        mTimeStr = str
        mTime = tm
    End Sub
    Public Sub setModeAspect(ByVal Value As Integer)
        myMode = Value
    End Sub
    ''' <summary>
    ''' The demuxer is late-bound, so its xStart, xEnd, xStartSample, xEndSample and audioFormat
    ''' members are resolved at run time. xStart and xEnd are the marker image's left pixel, and the
    ''' marker line sits 29 pixels to its right.
    ''' </summary>
    Dim _mMyDemux As Object
    ''' <summary>
    ''' Drag state set on MouseDown: whether a drag is active, whether it moves the start marker
    ''' rather than the end one, and the x where it began.
    ''' </summary>
    Dim MARKERStartMove As Boolean = False
    Dim MARKERMove As Boolean = False
    Dim MarkerXRef As Long

    Private Delegate Sub deleg2(ByVal donnee As Long)

    ''' <summary>
    ''' Replaces the graph with centered text at the given width.
    ''' </summary>
    Sub drawMessage(ByVal message As String, ByVal width As Int64)
        Try

            If DRAWPLAYPOSITIONB Or RAWDRAWING Then Exit Sub
            If drawStartEndMarkersB Then Exit Sub

            If DRAWINGMESSAGE = True Then Exit Sub

            DRAWINGMESSAGE = True


            Me.Width = width
            ' This local Bitmap_, and the untyped local g below, shadow the fields of the same
            ' names.
            Dim Bitmap_ As Bitmap = New Bitmap(Me.Width, Me.Height)
            ' bmpFond becomes an empty bitmap, so a later marker or play-position draw works over
            ' this blank layer instead of the previous graph.
            bmpFond = New Bitmap(Me.Width, Me.Height)

            Dim g
            g = Graphics.FromImage(Bitmap_)
            g.Clear(Color.White)

            Dim tailleFont As New SizeF()
            tailleFont = g.MeasureString(message, the_fontDrawing)
            g.DrawString(message, the_fontDrawing, Brushes.Chocolate, Me.Width / 2 - tailleFont.Width / 2, Me.Height / 2 - tailleFont.Height / 2)

            picContain.Image = Bitmap_
        Catch ex As Exception

        Finally
            DRAWINGMESSAGE = False

        End Try
    End Sub

    ''' <summary>
    ''' Applies a color matrix that negates R, G and B and keeps alpha, drawing into a new 32bpp RGB
    ''' bitmap with the source's size and resolution.
    ''' </summary>
    Private Function InvertColors(ByVal srcImage As Image) As Image
        Dim att As New System.Drawing.Imaging.ImageAttributes
        Dim cm As New Imaging.ColorMatrix _
            (New Single()() _
                {New Single() {-1, 0, 0, 0, 0}, _
                 New Single() {0, -1, 0, 0, 0}, _
                 New Single() {0, 0, -1, 0, 0}, _
                 New Single() {0, 0, 0, 1, 0}, _
                 New Single() {0, 0, 0, 0, 1}})

        att.SetColorMatrix(cm)

        Dim dest_bmp As Object = New Bitmap( _
            srcImage.Width, srcImage.Height, _
            Imaging.PixelFormat.Format32bppRgb)
        dest_bmp.SetResolution( _
            srcImage.HorizontalResolution, _
            srcImage.VerticalResolution)

        Dim g As Graphics = Graphics.FromImage(dest_bmp)
        g.DrawImage(srcImage, New Rectangle(0, 0, dest_bmp.Width, dest_bmp.Height), 0, 0, srcImage.Width, srcImage.Height, GraphicsUnit.Pixel, att)

        g.Dispose()
        att.Dispose()

        Return dest_bmp
    End Function
    Private drawStartEndMarkersB As Boolean = False
    ''' <summary>
    ''' Builds bmpFondMarkers from bmpFond and darkens everything outside the start..end selection
    ''' with black at alpha 120. When MarkersVisible is set it also draws the dotted lines and
    ''' marker images. A call made while another one runs returns before the Try and leaves the
    ''' busy flag alone; past that, the Finally clears the flag on every exit, including the early
    ''' return when bmpFond is missing.
    ''' </summary>
    Sub drawStartEndMarkers(Optional ByVal MarkersVisible As Boolean = True)


        If drawStartEndMarkersB Then Exit Sub
        Try

            drawStartEndMarkersB = True


            If bmpFond Is Nothing Then Exit Sub

            ' An xEnd below -29 puts the end line left of pixel 0, so it is reset to Width - 29,
            ' which places the end line at the right edge.
            If _mMyDemux.xEnd < -29 Then _mMyDemux.xEnd = Me.Width - 29
            ' The old layer stays referenced until the new one is assigned to picContain.
            Dim oldMarkers As Bitmap = bmpFondMarkers
            bmpFondMarkers = Nothing
            bmpFondMarkers = New Bitmap(Me.Width, Me.Height)

            Dim grafft As Graphics
            grafft = Graphics.FromImage(bmpFondMarkers)


            Dim Coord As New PointF
            Coord.X = 0
            Coord.Y = 0
            grafft.DrawImage(bmpFond, Coord)
            Dim x1 As Integer

            ' start to 1;
            If _mMyDemux.xStart > -29 Then
                ' xStart + 29 is the start line's pixel column. For example, xStart 71 shades the
                ' columns from 0 up to column 100.
                x1 = _mMyDemux.xStart + 29
                Dim RecV As Rectangle
                RecV.X = 0
                RecV.Y = 0
                RecV.Width = x1
                RecV.Height = Me.Height
                Dim col As Color
                col = Color.FromArgb(120, Color.Black)
                Dim Sld As New SolidBrush(col)
                grafft.FillRectangle(Sld, RecV)
                Sld.Dispose()

            End If
            ' Keeps the end line at or before the right edge before the right-hand shading is
            ' measured.
            If _mMyDemux.xEnd >= Me.Width - 29 Then _mMyDemux.xEnd = Me.Width - 29
            x1 = _mMyDemux.xEnd
            ' totalWidth to end
            If _mMyDemux.xEnd < Me.Width Then

                Dim RecV As Rectangle
                RecV.X = x1 + 29
                RecV.Y = 0
                ' For example, with Width 800 and xEnd 671, the shade starts at 700 and is 100
                ' pixels wide.
                RecV.Width = Me.Width - (x1 + 29)
                RecV.Height = Me.Height

                Dim col As Color
                col = Color.FromArgb(120, Color.Black)
                Dim Sld As New SolidBrush(col)
                grafft.FillRectangle(Sld, RecV)
                Sld.Dispose()

            End If
            If MarkersVisible = True Then
                Dim dotPen As New Pen(Color.Orange, 2)
                dotPen.DashStyle = Drawing2D.DashStyle.Dot
                ' The start line runs from y 33, below the start image drawn at y 13, to the
                ' bottom. The end line runs from y 13 down to Height - 38, where the end image is
                ' drawn.
                grafft.DrawLine(dotPen, _mMyDemux.xStart + 29, 33, _mMyDemux.xStart + 29, Me.Height)
                grafft.DrawLine(dotPen, _mMyDemux.xEnd + 29, 13, _mMyDemux.xEnd + 29, Me.Height - 38)
                dotPen.Dispose()

                grafft.DrawImage(imgDraw.Images(0), _mMyDemux.xStart, 13)
                grafft.DrawImage(imgDraw.Images(1), _mMyDemux.xEnd, Me.Height - 38)
            End If

            grafft.Dispose()
            picContain.Image = bmpFondMarkers
            ' The previous marker layer is no longer shown once the new one is.
            If oldMarkers IsNot Nothing Then oldMarkers.Dispose()

            GC.Collect()
        Catch ex As Exception

        Finally
            drawStartEndMarkersB = False

        End Try


    End Sub

    Sub drawPlayMessage(ByVal messga As String)

    End Sub
    ''' <summary>
    ''' Draws the play line at the first column whose time reaches second, labeled with messga, and
    ''' may scroll the control to keep it in view.
    ''' </summary>
    Sub drawPlayPosition(ByVal messga As String, ByVal second As Double)

        Try
            If RAWDRAWING Or DRAWPLAYMESSGAENB Then Exit Sub
            If drawStartEndMarkersB Then Exit Sub

            If RAWDRAWING = True Then Exit Sub
            ' Needs both layers from drawNow and drawStartEndMarkers. Before they exist, nothing
            ' is drawn.
            If bmpFond Is Nothing Then Exit Sub
            If bmpFondMarkers Is Nothing Then Exit Sub

            bmp01 = New Bitmap(Me.Width, Me.Height)
            Dim Graf3
            Graf3 = Graphics.FromImage(bmp01)
            Graf3.Clear(Color.White)
            Dim Coord As PointF
            Coord.X = 0
            Coord.Y = 0
            Graf3.DrawImage(bmpFondMarkers, Coord)
            ' Only the first matching column is drawn, because of Exit For. If no column reaches
            ' the time, bmp01 is shown without a play line.
            For i As Integer = 0 To timePos.GetLength(0) - 1
                If timePos(i) / 1000 >= second Then
                    Dim fontDraw As New SizeF()
                    fontDraw = Graf3.MeasureString(messga, the_font)


                    ' Auto-scroll is skipped while the period started by SetInactiveReplaceAuto is
                    ' still running, and when nothing is playing.
                    If Me.mInactiveReplace = False And myMain.isPlaying = True Then

                        If myMain Is Nothing = False AndAlso i > Me.mContainerWidth AndAlso Me.Left + i > Me.mContainerWidth - 50 Then

                            Dim dist As Long = Me.Left + i - Me.mContainerWidth - 50
                            If dist < 0 Then dist = dist * -1
                            Dim k As Integer = 1
                            Dim left120 As Long = i * -1 + Me.mContainerWidth - 50
                            left120 = left120 + dist
                            If dist > 3000 Then

                                While k < dist
                                    Me.Invoke(New deleg1(AddressOf changeLeft), left120 - k)
                                    picContain.Update()
                                    k += 600
                                End While
                            ElseIf dist > 500 Then
                                While k < dist
                                    Me.Invoke(New deleg1(AddressOf changeLeft), left120 - k)
                                    picContain.Update()
                                    k += 60
                                End While
                            ElseIf dist > 150 Then
                                While k < dist
                                    Me.Invoke(New deleg1(AddressOf changeLeft), left120 - k)
                                    picContain.Update()
                                    k += 8
                                End While
                            Else

                                Me.Invoke(New deleg1(AddressOf changeLeft), i * -1 + Me.mContainerWidth - 50)
                            End If
                        End If
                    End If

                    Dim pnn As New Pen(Color.FromArgb(120, 0, 0, 0), 2)
                    Graf3.DrawLine(pnn, i, 13, i, Me.Height - 18)
                    Graf3.DrawString(messga, the_font, Brushes.Black, i, Me.Height - 18 - fontDraw.Height)
                    ' If the play line crosses a ruler label, that label's box is outlined.
                    ' Otherwise a small grey tick is drawn on the 11-pixel ruler band at the play
                    ' column.
                    Dim res As Point = getCollisionX(i)

                    If res.X < 0 Then
                        Graf3.DrawRectangle(pnn, i - 2, 1, 4, 11)
                        Graf3.FillRectangle(Brushes.DarkGray, i - 1, 2, 2, 9)
                    Else
                        Graf3.DrawRectangle(pnn, res.X, 1, res.Y, 11)
                    End If
                    Exit For
                End If
            Next

            picContain.Image = bmp01
            ' Only the field is cleared. picContain still holds the bitmap it is showing.
            bmp01 = Nothing

        Catch ex As Exception
        Finally
            DRAWPLAYPOSITIONB = False

        End Try
    End Sub

    ''' <summary>
    ''' Returns the pointsTimeLine entry whose label strictly contains currentPos, or (-1, -1). For
    ''' example, a label at X 100 with width 30 matches columns 101 to 129.
    ''' </summary>
    Private Function getCollisionX(ByVal currentPos As Long) As Point
        Dim ret As New Point()
        ret.X = -1
        ret.Y = -1

        For i As Integer = 0 To pointsTimeLine.GetLength(0) - 1
            If currentPos > pointsTimeLine(i).X And currentPos < pointsTimeLine(i).X + pointsTimeLine(i).Y Then
                ret = pointsTimeLine(i)
                Exit For
            End If
        Next

        Return ret
    End Function
    ''' <summary>
    ''' Builds bmpFond from the demuxer's frames, then places the markers and draws the play
    ''' position. myWidth is capped at 32767 columns.
    ''' </summary>
    Sub drawNow(ByVal myDemuxer As Object, Optional ByVal myWidth As Int64 = 32767, Optional ByVal ContainerWidth As Int64 = 0)
        Try
            mContainerWidth = ContainerWidth
            _mMyDemux = myDemuxer

            RAWDRAWING = True

            If (myWidth > 32767) Then
                myWidth = 32767
            End If

            Dim mywidth2 As Int64 = myWidth

            ' Both arrays start with one slot per frame. In the downsampling branch they are
            ' resized to one slot per column.
            ReDim smoothedGains(_mMyDemux.audioFormat.mFrameGains.GetLength(0) - 1)
            ReDim timePos(_mMyDemux.audioFormat.mFrameGains.GetLength(0) - 1)


            Dim scaleFactor As Double = 1, yscaleCalc As Int64
            Dim i As Integer
            yscaleCalc = _mMyDemux.audioFormat.mFrameGains.GetLength(0) - 1

            ' When the frames fit, there is one column per frame, and the control is resized
            ' through Invoke to the last frame index.
            If yscaleCalc <= mywidth2 Then
                myWidth = yscaleCalc
                mywidth2 = yscaleCalc
                Dim xd As Integer = mywidth2

                bmpFond = New Bitmap(xd, Me.Height)

                Me.Invoke(New deleg2(AddressOf changeWidth), xd)

                For i = 0 To yscaleCalc
                    timePos(i) = _mMyDemux.audioFormat.mFrameDuration(i)
                    smoothedGains(i) = _mMyDemux.audioFormat.mFrameGains(i)
                Next
            Else
                ' Otherwise frames are sampled at i * scaleFactor, with the Double index rounded.
                ' For example, 10000 frames over 2000 columns gives a scaleFactor of 4.9995, so
                ' column 100 reads frame 500.
                bmpFond = New Bitmap(Me.Width, Me.Height)
                ReDim smoothedGains(0)
                ReDim smoothedGains(mywidth2)
                ReDim timePos(mywidth2)
                scaleFactor = yscaleCalc / mywidth2

                For i = 0 To mywidth2
                    smoothedGains(i) = _mMyDemux.audioFormat.mFrameGains(i * scaleFactor)
                    timePos(i) = _mMyDemux.audioFormat.mFrameDuration(i * scaleFactor)
                Next

            End If

            ' A three-point moving average, done in place, so each entry uses its already-smoothed
            ' left neighbour. The two ends average two values. It runs only when there are more
            ' than four columns. For example, raw 30, 60, 90 gives 10 + 20 + 30 = 60 for the
            ' middle entry.
            If smoothedGains.GetLength(0) - 1 > 2 Then
                smoothedGains(0) = (smoothedGains(0) / 2) + (smoothedGains(1) / 2)
                For i = 1 To smoothedGains.GetLength(0) - 2
                    smoothedGains(i) = (smoothedGains(i - 1) / 3) + (smoothedGains(i) / 3) + (smoothedGains(i + 1) / 3)
                Next
                smoothedGains(smoothedGains.GetLength(0) - 1) = (smoothedGains(smoothedGains.GetLength(0) - 2) / 2) + (smoothedGains(smoothedGains.GetLength(0) - 1) / 2)
            End If

            Dim histogram(256) As Integer
            Dim max As Double, midGain As Double, sum As Integer, value As Integer, midLimit As Integer

            i = 0
            max = 1
            While i <= (smoothedGains.GetLength(0) - 1)

                If smoothedGains(i) > max Then
                    max = smoothedGains(i)
                End If
                i += 1
            End While
            ' The search for the highest value indexes histogram, so it starts at the top bin at most.
            If max > 255 Then max = 255

            ' Builds a 256-bin histogram of the gains after clamping each gain to 0..255.
            i = 0
            While i <= (smoothedGains.GetLength(0) - 1)

                value = smoothedGains(i)
                If (value < 0) Then
                    value = 0
                End If
                If value > 255 Then
                    value = 255
                End If
                If value > max Then
                    max = value
                End If
                histogram(value) += 1
                i += 1
            End While

            ' The floor is the bin where the lowest 5% of columns are passed, plus one. With 2001
            ' columns, midLimit is 100.
            midGain = 0
            sum = 0
            midLimit = (smoothedGains.GetLength(0) - 1) / 20
            While (midGain < 255 And sum < midLimit)
                sum += histogram(midGain)
                midGain += 1
            End While

            ' The peak walks down from the highest bin until 1% of the columns lie above it, and
            ' it never goes below 2. This keeps a few spikes from flattening the graph.
            sum = 0
            ' Second, calculate highest value
            While (max > 2 And sum < (smoothedGains.GetLength(0) - 1) / 100)
                sum += histogram(max)
                max -= 1
            End While

            Dim heights(smoothedGains.GetLength(0) - 1) As Double, range As Double, value2 As Double
            ' Avoids a division by zero when the floor and the peak coincide.
            range = max - midGain
            If (range = 0) Then
                range = 1
            End If

            i = 0
            While i <= (smoothedGains.GetLength(0) - 1)

                ' For example, with a floor of 20 and a peak of 120, a gain of 70 maps to 0.5 and
                ' is drawn at 0.25.
                value2 = (smoothedGains(i) - midGain) / range


                ' Clamp to values between 0...1
                If (value2 < 0) Then
                    value2 = 0
                End If
                If (value2 > 1) Then
                    value2 = 1
                End If

                ' Square the value to make drawing look a bit better. The hight values
                ' will stand out more.
                value2 *= value2

                heights(i) = value2
                i += 1
            End While


            GrafFond = Graphics.FromImage(bmpFond)
            GrafFond.Clear(Color.White)
            GrafFond.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            Dim maxAmplitude As Int64 = _mMyDemux.audioFormat.mMaxGain

            If maxAmplitude > 250 Then
                maxAmplitude = 256
            End If
            Dim lastTimeValid As Integer = 0
            ' Half the band between the 11-pixel ruler at the top and the 18 pixels kept at the
            ' bottom. With Height 129 it is 50, and the center line is at y 61.
            Dim y_scale As Int64 = (Me.Height - 18 - 11) / 2
            GrafFond.DrawRectangle(Pens.Beige, 0, 0, Me.Width, 11)
            ReDim pointsTimeLine(0)
            Dim idx As Int64 = 0
            i = 0
            While i <= (smoothedGains.GetLength(0) - 1)
                ' The column's time in whole seconds, compared with the next label time
                ' lastTimeValid.
                Dim curtime As Int64 = timePos(i) / 1000

                If curtime > lastTimeValid Then

                    Dim pn22 As New Pen(Color.FromArgb(100, 0, 0, 0), 1)
                    If i > 0 Then GrafFond.DrawLine(pn22, i, 16, i, Me.Height - 23)

                    Dim printVar As String
                    If _mMyDemux.audioFormat.mDuration >= 3600 Then
                        printVar = functions.timeToString(lastTimeValid)
                    Else
                        printVar = functions.timeToStringMinute(lastTimeValid)
                    End If
                    Dim fontDraw As New SizeF()
                    fontDraw = GrafFond.MeasureString(printVar, the_font)
                    Dim writeX As Long
                    ' The labels at the first and last columns start just right of the column so
                    ' they are not cut off. Other labels are centered on their tick.
                    If i = 0 Or i = (smoothedGains.GetLength(0) - 1) Then
                        writeX = i + 1
                    Else
                        writeX = i - fontDraw.Width / 2
                    End If
                    GrafFond.DrawString(printVar, the_font, Brushes.Black, writeX, 1)

                    ReDim Preserve pointsTimeLine(idx)

                    pointsTimeLine(idx).X = writeX
                    pointsTimeLine(idx).Y = fontDraw.Width
                    idx += 1

                    ' The label interval grows with scaleFactor and is larger when mOutFormat
                    ' starts with WMA. The sum is stored in an Integer, so it rounds: with
                    ' scaleFactor 10 and no WMA, 0 becomes 17.
                    If scaleFactor > 5 Then

                        If Mid(_mMyDemux.mOutFormat, 1, 3) = "WMA" Then
                            lastTimeValid += 5 * (scaleFactor / 2)
                        Else
                            lastTimeValid += 5 * (scaleFactor / 3)
                        End If
                    Else
                        If Mid(_mMyDemux.mOutFormat, 1, 3) = "WMA" Then
                            lastTimeValid += scaleFactor * 10
                        Else
                            lastTimeValid += scaleFactor * 5
                        End If
                    End If

                End If
                ' Bars are mirrored around the center line. With h2 = 12 and y_scale = 50, the bar
                ' runs from y 49 to y 73.
                Dim h2 As Long = y_scale * heights(i)
                Dim pn As New Pen(Color.FromArgb(160, 0, 128, 110), 1)
                GrafFond.DrawLine(pn, i, y_scale + 11 - h2, i, y_scale + 11)
                GrafFond.DrawLine(pn, i, y_scale + 11, i, Me.Height - 18 - (y_scale - h2))

                i += 1
            End While

            If _mMyDemux.xStartSample < 0 Then _mMyDemux.xStartSample = 0

            For i = 0 To smoothedGains.GetLength(0) - 1

                ' The start marker goes to the first column whose time reaches the start frame's
                ' time, offset by -29 so that its line lands on that column.
                If timePos(i) >= _mMyDemux.audioFormat.mFrameDuration(_mMyDemux.xStartSample) Then

                    _mMyDemux.xStart = i - 29
                    Exit For

                End If
            Next
            ' A negative end sample places the end marker on the last column. Otherwise the end
            ' sample is clamped to the last frame and moved back past frames whose time is zero or
            ' less.
            If _mMyDemux.xEndSample >= 0 Then
                If _mMyDemux.xEndSample > _mMyDemux.audioFormat.mFrameDuration.getLength(0) - 1 Then _mMyDemux.xEndSample = _mMyDemux.audioFormat.mFrameDuration.getLength(0) - 1

                Dim tmpendraw As Int64
                tmpendraw = _mMyDemux.audioFormat.mFrameDuration(_mMyDemux.xEndSample)
                While tmpendraw <= 0
                    _mMyDemux.xEndSample = _mMyDemux.xEndSample - 1
                    tmpendraw = _mMyDemux.audioFormat.mFrameDuration(_mMyDemux.xEndSample)
                End While
                ' Finds the last column with a positive time. An end at or past that time pins the
                ' marker there, and an earlier end uses the first column that reaches it.
                Dim idx_ As Integer = 1
                Dim MaxValue As Int64
                MaxValue = timePos(smoothedGains.GetLength(0) - idx_)
                While MaxValue <= 0
                    idx_ += 1
                    MaxValue = timePos(smoothedGains.GetLength(0) - idx_)
                End While

                If _mMyDemux.audioFormat.mFrameDuration(_mMyDemux.xEndSample) >= timePos(smoothedGains.GetLength(0) - idx_) Then
                    _mMyDemux.xEnd = smoothedGains.GetLength(0) - idx_ - 29
                Else
                    For i = 0 To smoothedGains.GetLength(0) - 1
                        If _mMyDemux.xEndSample <= _mMyDemux.audioFormat.mFrameDuration.getLength(0) Then
                            If timePos(i) >= _mMyDemux.audioFormat.mFrameDuration(_mMyDemux.xEndSample) Then

                                _mMyDemux.xEnd = i - 29
                                Exit For
                            End If
                        End If
                    Next

                End If

            Else
                _mMyDemux.xEnd = smoothedGains.GetLength(0) - 1 - 29
            End If


            picContain.Image = bmpFond


            ' The markers are drawn first, so that drawPlayPosition, which returns while
            ' RAWDRAWING is set, can put the play position on top of them.
            drawStartEndMarkers(True)

            System.Threading.Thread.Sleep(100)

            RAWDRAWING = False
            drawPlayPosition(mTimeStr, mTime)


        Catch ex As Exception
        Finally
            RAWDRAWING = False
        End Try


    End Sub



    ''' <summary>
    ''' Ignored while the file list is empty or a conversion runs. A press on a marker starts a
    ''' drag, but only when nothing is playing. A press anywhere else raises clickOn with the frame
    ''' index under the pointer.
    ''' </summary>
    Private Sub picContain_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picContain.MouseDown
        Try
            If myMain Is Nothing = False Then

                If CType(myMain.ListViewFile, ListView).Items.Count = 0 Then Exit Sub
                If myMain.mIsConverting Then Exit Sub
            End If


            Dim donnee As Long = e.X
            Dim coefX As Double = CType(donnee, Double)
            Dim newPosition As Double = coefX
            newPosition = newPosition / Me.Width
            newPosition = newPosition * (_mMyDemux.audioFormat.mFrameGains.GetLength(0) - 1)

            If isOnMarkerStart(e.X, e.Y) Or isOnMarkerEnd(e.X, e.Y) Then
                If myMain.isPlaying Then Exit Sub
                MARKERMove = True
                ' When both hit areas match, the start marker wins, because this test is checked
                ' first.
                MARKERStartMove = CType(isOnMarkerStart(e.X, e.Y), Boolean)
                MarkerXRef = e.X
            Else
                RaiseEvent clickOn(newPosition, _mMyDemux)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The start marker's hit area is 58 pixels wide from xStart, and from y 13 to 33.
    ''' </summary>
    Private Function isOnMarkerStart(ByVal x As Int64, ByVal y As Int64) As Boolean
        Dim ret As Boolean = False
        If (x >= _mMyDemux.xStart And x <= _mMyDemux.xStart + 58) And (y >= 13 And y <= 33) Then
            ret = True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Only the leftmost 10 pixels of the start marker's hit area.
    ''' </summary>
    Private Function isOnMarkerStartPlus(ByVal x As Int64, ByVal y As Int64) As Boolean
        Dim ret As Boolean = False
        If (x >= _mMyDemux.xStart And x <= _mMyDemux.xStart + 10) And (y >= 13 And y <= 33) Then
            ret = True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Only the rightmost 10 pixels of the start marker's hit area.
    ''' </summary>
    Private Function isOnMarkerStartMoins(ByVal x As Int64, ByVal y As Int64) As Boolean
        Dim ret As Boolean = False
        If (x <= _mMyDemux.xStart + 58 And x >= _mMyDemux.xStart + 48) And (y >= 13 And y <= 33) Then
            ret = True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' The end marker's hit area is 58 pixels wide from xEnd, and 20 pixels tall from Height - 38.
    ''' </summary>
    Private Function isOnMarkerEnd(ByVal x As Int64, ByVal y As Int64) As Boolean
        Dim ret As Boolean = False
        If (x >= _mMyDemux.xEnd And x <= _mMyDemux.xEnd + 58) And (y >= Me.Height - 38 And y <= (Me.Height - 38) + 20) Then
            ret = True
        End If
        Return ret
    End Function

    Private Sub picContain_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picContain.MouseMove

        If myMain Is Nothing = False Then

            If CType(myMain.ListViewFile, ListView).Items.Count = 0 Then Exit Sub
        End If
        ' Stops a move event from being handled while another one is still being handled.
        If INMOUSEMOVE = True Then Exit Sub
        INMOUSEMOVE = True

        If MARKERMove Then

            Dim donnee As Long = e.X
            Dim coefX As Double = CType(donnee, Double)
            Dim newPosition As Double = coefX
            newPosition = newPosition / Me.Width
            newPosition = newPosition * (_mMyDemux.audioFormat.mFrameGains.GetLength(0) - 1)

            ' Compared with the press point, not the previous move, so after the pointer has left
            ' that x, every move redraws.
            If MarkerXRef <> e.X Then

                If MARKERStartMove Then


                    ' xStart is e.X - 29, clamped so that the line stays between column 0 and
                    ' Width. A start that passes the end drags the end marker, and its sample,
                    ' along with it.
                    If e.X - 29 < -29 Then
                        _mMyDemux.xStart = -29
                    ElseIf e.X > Me.Width Then
                        _mMyDemux.xStart = Me.Width - 29
                    Else

                        _mMyDemux.xStart = e.X - 29
                    End If
                    If _mMyDemux.xStart > _mMyDemux.xEnd Then
                        _mMyDemux.xEnd = _mMyDemux.xStart
                        _mMyDemux.xEndSample = newPosition
                    End If
                    _mMyDemux.xStartSample = newPosition
                    drawStartEndMarkers()

                Else
                    If e.X - 29 < -29 Then
                        _mMyDemux.xEnd = -29
                    ElseIf e.X > Me.Width Then
                        _mMyDemux.xEnd = Me.Width - 29
                    Else

                        _mMyDemux.xEnd = e.X - 29
                    End If

                    ' An end pulled before the start is pinned to the start and takes the start's
                    ' sample, so the selection never inverts.
                    If _mMyDemux.xEnd < _mMyDemux.xStart Then
                        _mMyDemux.xEnd = _mMyDemux.xStart
                        _mMyDemux.xEndSample = _mMyDemux.xstartSample
                    Else
                        _mMyDemux.xEndSample = newPosition

                    End If
                    drawStartEndMarkers()


                End If
                RaiseEvent OnChangeStartEnd(_mMyDemux)
            End If

        End If
        INMOUSEMOVE = False
    End Sub

    Private Sub picContain_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles picContain.MouseLeave
        MARKERMove = False
    End Sub

    Private Sub picContain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picContain.MouseUp
        MARKERMove = False

    End Sub

    Dim mInactiveReplace As Boolean = False
    Dim mSecondInactive As Int64
    Dim start_time As DateTime
    Dim elapsed_time As TimeSpan

    ''' <summary>
    ''' Clears the no-scroll period once enough time has passed. Then, unless another drawing is
    ''' under way, it redraws the play position while myMain reports playback.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Try
            If mInactiveReplace Then
                elapsed_time = Now.Subtract(start_time)
                If elapsed_time.TotalMilliseconds >= mSecondInactive Then
                    mInactiveReplace = False

                End If
            End If

            If DRAWPLAYPOSITIONB Or RAWDRAWING Then Exit Sub
            If drawStartEndMarkersB Then Exit Sub


            If DRAWINGMESSAGE = True Then Exit Sub
            If myMain Is Nothing Then Exit Sub
            If myMain.isPlaying Then
                drawPlayPosition(mTimeStr, mTime)
                GC.Collect()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Dim INMOUSEMOVE As Boolean = False

    ''' <summary>
    ''' For the given number of milliseconds, drawPlayPosition does not scroll. The first tick at or
    ''' past that time ends the period.
    ''' </summary>
    Public Sub SetInactiveReplaceAuto(ByVal inMilliSecondsInactive As Int64)
        start_time = Now
        mInactiveReplace = True
        mSecondInactive = inMilliSecondsInactive

    End Sub
    ''' <summary>
    ''' Recomputes the marker pixels from the stored samples against the current timePos, without
    ''' redrawing. Before drawNow has filled smoothedGains, the GetLength call throws and the
    ''' exception is swallowed.
    ''' </summary>
    Public Sub reCalculXStartXEnd()
        Dim i As Integer
        Try
            If _mMyDemux.xStartSample < 0 Then _mMyDemux.xStartSample = 0

            For i = 0 To smoothedGains.GetLength(0) - 1

                If _mMyDemux.xStartSample > _mMyDemux.audioFormat.mFrameDuration.length - 1 Then
                    _mMyDemux.xStartSample = _mMyDemux.audioFormat.mFrameDuration.length - 1
                End If
                If timePos(i) >= _mMyDemux.audioFormat.mFrameDuration(_mMyDemux.xStartSample) Then

                    _mMyDemux.xStart = i - 29
                    Exit For

                End If
            Next
            ' An end sample of 0 or less leaves xEnd unchanged here. If no column reaches the end
            ' time, xEnd also stays as it was.
            If _mMyDemux.xEndSample > 0 Then
                If _mMyDemux.xEndSample > _mMyDemux.audioFormat.mFrameDuration.length - 1 Then
                    _mMyDemux.xEndSample = _mMyDemux.audioFormat.mFrameDuration.length - 1
                End If

                For i = 0 To smoothedGains.GetLength(0) - 1
                    If timePos(i) >= _mMyDemux.audioFormat.mFrameDuration(_mMyDemux.xEndSample) Then

                        _mMyDemux.xend = i - 29
                        Exit For
                    End If
                Next

            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub picContain_Click(sender As System.Object, e As System.EventArgs) Handles picContain.Click

    End Sub
End Class
