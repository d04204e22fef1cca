' Loads one or two eye images, converts them on request to an unchanged stereo layout, an
' equirectangular panorama or a cube map, and saves the result. Dropped or opened files go through
' dropfile or dropfileRight to a loader chosen by extension and aspect ratio. The loaders fill
' bmInputLeft and bmInputright and tick the input and output radio buttons. cmdConvert_Click then
' calls create, which reads those radio buttons to route the inputs through toRectangular,
' fisheyeToRectangular, toStereoTB, toStereoSBS and toCube into bmOutputMain, before showOutput
' displays the result and the save dialog writes it. Choices such as projection, layout, cube size
' and folders are read from and written back to defaults.
Imports System.Drawing.Imaging

Public Class frmMain
    ''' <summary>
    ''' Left-eye or only input. Every conversion starts from it, and its resolution is copied onto
    ''' most of the output bitmaps.
    ''' </summary>
    Dim bmInputLeft As Bitmap
    ''' <summary>
    ''' Right-eye input, Nothing for a mono image. When set, create and toCube produce a second eye
    ''' (pairCount becomes 2).
    ''' </summary>
    Dim bmInputright As Bitmap
    ''' <summary>
    ''' Twelve output slots, enough for six cube faces times two eyes saved separately. Slots 0 and
    ''' 1 show in picOutputMain and picOutputRight, and slots 2 to 11 show in picOutputRest.
    ''' </summary>
    Dim bmOutputMain(11) As Bitmap
    ''' <summary>
    ''' Remembered so that getCore can derive the suggested save name from it.
    ''' </summary>
    Dim filenameInputLeft As String

    Dim viewPointX As Single = 0
    ''' <summary>
    ''' Set by loadCardboard and passed negated to toRectangular as the vertical offset of the
    ''' picture inside the padded panorama.
    ''' </summary>
    Dim viewPointY As Single = 0

    ''' <summary>
    ''' Ten boxes, created lazily by showOutput, for output slots 2 to 11.
    ''' </summary>
    Dim picOutputRest(9) As PictureBox
    ''' <summary>
    ''' Calibration handed to each clsCubemap used for fish-eye input. Its radius180 sizes the
    ''' panorama made by fisheyeToRectangular.
    ''' </summary>
    Dim currentFisheye As New clsFisheyeCalibration()

    ''' <summary>
    ''' Replaces the left input image with a light-blue instruction card. It widens the box to 2:1
    ''' and moves the right box 8 pixels past it, so that the two stay side by side.
    ''' </summary>
    Private Sub showDropLeft()
        picInputLeft.Width = 2 * picInputLeft.Height
        picInputRight.Left = picInputLeft.Right + 8

        Dim bm As New Bitmap(picInputLeft.Width, picInputLeft.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
        Dim grs As Graphics

        grs = Graphics.FromImage(bm)
        grs.Clear(Color.LightBlue)

        grs.DrawString(tr("Drag and drop one of the following:") + vbCrLf + "    * " + tr("Left-eye part image of a stereo image") + vbCrLf + "    * " + tr("A (non-stereo) 360º panorama") + vbCrLf + "    * " + tr("A 360º side-by-side panorama") + vbCrLf + "    * " + tr("A 360º top-bottom panorama") + vbCrLf + "    * " + tr("Photosphere (*.vr.jpg, google Cardboard camera)") + vbCrLf + "    * " + tr("MPO stereo image file") + vbCrLf + "    * " + tr("JPS stereo file") + vbCrLf + tr("Maximum image size: 32000x16000"), New Font(Me.Font.FontFamily, 12), New SolidBrush(Color.Black), New Point(8, 8))

        picInputLeft.Image = bm
        lblSize.Text = ""
        picInputLeft.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the right-eye placeholder card at the same height as the left box. The bitmap is drawn
    ''' at the left box's size and stretched to fit.
    ''' </summary>
    Private Sub showDropRight()
        picInputRight.Width = 2 * picInputLeft.Height
        picInputRight.Height = picInputLeft.Height

        Dim bm As New Bitmap(picInputLeft.Width, picInputLeft.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
        Dim grs As Graphics

        grs = Graphics.FromImage(bm)
        grs.Clear(Color.LightBlue)

        grs.DrawString(tr("Drop right-eye of a stereo image here (optional)"), New Font(Me.Font.FontFamily, 12), New SolidBrush(Color.Black), New Point(8, 8))

        picInputRight.Image = bm
        picInputRight.Refresh()
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Called before any control setup.
        convertAll()
        'setup controls
        cmdConvert.Top = frameCubemap.Top
        showProgress("")
        showDropLeft()
        showDropRight()


        registered = frmLicense.hasBeenLicensed()
        showCaption()

        'restore defaults
        defaults.load()

        With picInputLeft
            .SizeMode = PictureBoxSizeMode.StretchImage
        End With
        With picInputRight
            .SizeMode = PictureBoxSizeMode.StretchImage
        End With
        With cmbCubeSize
            .Items.Clear()
            .Items.Add(1024)
            .Items.Add(1536)
            .Items.Add(2000)
            .Items.Add(3000)
            .Items.Add(4000)
            .Items.Add(5000)
            .Text = defaults.cubemap_Size
        End With
        ' Both frames start hidden. Checking an output option below fires its CheckedChanged
        ' handler, which reveals one of them; moving the cube frame onto the stereo frame makes
        ' them share one place.
        frameCubemap.Visible = False
        frameStereo.Visible = False
        frameCubemap.Top = frameStereo.Top
        ' If the stored projection matches none of the three strings, no output option is checked
        ' and both frames stay hidden.
        If defaults.projection = "CUBEMAP" Then optOutputCube.Checked = True
        If defaults.projection = "UNCHANGED" Then optOutputUnchanged.Checked = True
        If defaults.projection = "360X180" Then optOutputRect.Checked = True

    End Sub

    ''' <summary>
    ''' Only a plain image file becomes the right eye on its own. A Cardboard (.vr.jpg), MPO or JPS
    ''' file, or any other name, goes to dropfile, which reloads both eyes. Example: "Pano.VR.JPG"
    ''' lowercases to a .vr.jpg match and goes to dropfile.
    ''' </summary>
    Private Sub dropfileRight(filename As String)
        showProgress(tr("Opening image"), 50, ProgressBarStyle.Marquee)

        ' Output slots are emptied before the new right eye is read, so that no stale result
        ' refers to the old one.
        For i = 0 To 11
            If bmOutputMain(i) IsNot Nothing Then bmOutputMain(i) = Nothing
        Next

        'discard old images
        clearMemory()

        ' Not binds tighter than And, so this reads as "not a Cardboard file, and one of the plain
        ' image extensions".
        If Not LCase(filename) Like "*.vr.jpg" And (LCase(filename) Like "*.jpg" Or LCase(filename) Like "*.png" Or LCase(filename) Like "*.tif" Or LCase(filename) Like "*.tiff" Or LCase(filename) Like "*.jpeg") Then
            'open image
            If bmInputright IsNot Nothing Then bmInputright.Dispose()
            bmInputright = Nothing
            clearMemory()

            Try
                bmInputright = New Bitmap(filename)
            Catch ex As Exception
                ' The box still shows the disposed image, and the message repaints the form.
                showDropRight()
                MsgBox(tr("%1\n\nImage not recognised or it is too big", ex.Message))
                showProgress("")
                Exit Sub
            End Try
            ' Sizes the right box to the new image's aspect ratio.
            showImageRight()
        Else
            dropfile(filename)
        End If

        showProgress("")

    End Sub

    ''' <summary>
    ''' Reports unsupported formats and returns False for anything but 24-bit RGB. With no As clause
    ''' the result is typed Object.
    ''' </summary>
    Private Function checkImage(bm As Bitmap)
        If bm.PixelFormat <> PixelFormat.Format24bppRgb Then
            MsgBox(tr("Image format not supported. Use a 24 bit image"))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' An empty message hides both the bar and the label; any other message shows the label and the
    ''' bar in marquee style. Callers pass "" to end every operation.
    ''' </summary>
    Private Sub showProgress(message As String, Optional value As Integer = 0, Optional style As ProgressBarStyle = ProgressBarStyle.Continuous)
        If message <> "" Then
            ProgressBar1.Visible = True
            ProgressBar1.Style = ProgressBarStyle.Marquee
            ProgressBar1.Refresh()
            lblProgress.Visible = True
            lblProgress.Text = message & "         "
            lblProgress.Refresh()
        Else
            ProgressBar1.Visible = False
            lblProgress.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Drops the references in all twelve output slots and blanks both output boxes, repainting a
    ''' box only if it showed something.
    ''' </summary>
    Private Sub disposeOutput()
        For i = 0 To bmOutputMain.GetUpperBound(0)
            If bmOutputMain(i) IsNot Nothing Then bmOutputMain(i) = Nothing
        Next
        If picOutputMain.Image IsNot Nothing Then
            picOutputMain.Image = Nothing
            picOutputMain.Refresh()
        End If
        If picOutputRight.Image IsNot Nothing Then
            picOutputRight.Image = Nothing
            picOutputRight.Refresh()
        End If

        'clear memory
        clearMemory()
    End Sub

    ''' <summary>
    ''' Main loader for the left eye, or for both eyes from one file. The checks run in this order
    ''' because a .vr.jpg name also matches *.jpg. For an extension outside the list, nothing is
    ''' loaded, but the outputs are still cleared and filenameInputLeft still changes.
    ''' </summary>
    Private Sub dropfile(filename As String)
        ' A new file starts with no vertical offset. Only loadCardboard sets one again.
        viewPointX = 0
        viewPointY = 0

        ' Used as the starting folder of the open dialog.
        defaults.openPath = IO.Path.GetDirectoryName(filename)

        showProgress(tr("Opening image"), 50, ProgressBarStyle.Marquee)
        disposeOutput()

        filenameInputLeft = filename
        If LCase(filename) Like "*.vr.jpg" Then
            optInputSphere.Checked = True
            loadCardboard(filename)
            filenameInputLeft = filename
        ElseIf LCase(filename) Like "*.mpo" Then
            optInputPlanar.Checked = True
            txtAngle.Text = defaults.planar_Angle
            ' Checking Unchanged first lets its handler enable the layout options and restore the
            ' stored layout; the next line then forces side-by-side over it.
            optOutputUnchanged.Checked = True
            optOutputStereoSBS.Checked = True

            loadMPO(filename)
            filenameInputLeft = filename
        ElseIf LCase(filename) Like "*.jps" Then
            optInputPlanar.Checked = True
            txtAngle.Text = defaults.planar_Angle
            optOutputUnchanged.Checked = True
            optOutputStereoSBS.Checked = True

            loadJPS(filename)
            filenameInputLeft = filename
        ElseIf LCase(filename) Like "*.jpg" Or LCase(filename) Like "*.png" Or LCase(filename) Like "*.tif" Or LCase(filename) Like "*.tiff" Or LCase(filename) Like "*.jpeg" Then
            loadJPG(filename)
            filenameInputLeft = filename
        End If

        ProgressBar1.Visible = False
        showProgress("")
    End Sub

    ''' <summary>
    ''' Classifies a plain image by aspect ratio. With 8000x2000 (4:1), it is split by loadJPS into
    ''' two 4000x2000 eyes. With 4000x2000 (2:1), it stays a mono sphere. With 4000x4000, it is
    ''' split by loadTB into two 4000x2000 eyes. Anything else wider than 2:1 is a sphere. Otherwise
    ''' it is fish-eye when that option is visible and the test passes, else planar.
    ''' </summary>
    Private Sub loadJPG(filename As String)
        If bmInputLeft IsNot Nothing Then bmInputLeft.Dispose()

        bmInputLeft = Nothing
        clearMemory()

        'open image
        Try
            bmInputLeft = New Bitmap(filename)

        Catch ex As Exception
            ' The box still shows the disposed image, and the message repaints the form.
            showDropLeft()
            MsgBox(tr("%1\n\nImage not recognised or it is too big", ex.Message))
            Exit Sub
        End Try
        ' This case leaves through Exit Sub, so unlike the other cases it does not switch the
        ' output to cube map.
        If bmInputLeft.Width = 4 * bmInputLeft.Height Then
            loadJPS(filename)
            optInputSphere.Checked = True
            txtAngle.Text = "360"
            Exit Sub
        End If
        If bmInputLeft.Width = 2 * bmInputLeft.Height Then
            optInputSphere.Checked = True
            txtAngle.Text = "360"
        ElseIf bmInputLeft.Width = bmInputLeft.Height Then
            loadTB(filename)
            optInputSphere.Checked = True
            txtAngle.Text = "360"
        ElseIf bmInputLeft.Width > 2 * bmInputLeft.Height Then
            optInputSphere.Checked = True
            txtAngle.Text = "360"
        ElseIf optInputFisheye.Visible AndAlso isFishEye(bmInputLeft, 1837) Then
            optInputFisheye.Checked = True
        Else
            optInputPlanar.Checked = True
            txtAngle.Text = defaults.planar_Angle
        End If
        optOutputCube.Checked = True
        showImageLeft()
    End Sub

    ''' <summary>
    ''' Splits a side-by-side stereo file into left and right halves of half the width each. Width /
    ''' 2 is a Double, rounded to Integer when the bitmap is made. Example: a 4001-pixel width gives
    ''' 2000.5, which rounds to the even 2000.
    ''' </summary>
    Private Sub loadJPS(filename As String)
        Dim bmJPS As Bitmap

        showProgress(tr("Loading image"), 0, ProgressBarStyle.Continuous)

        Try
            bmJPS = New Bitmap(filename)
        Catch ex As Exception
            MsgBox(tr("%1\n\nImage not recognised or it is too big", ex.Message))
            showProgress("")
            Exit Sub
        End Try

        Try
            ' Keeps the source's pixel format, so that a 24-bit file stays 24-bit as toCube
            ' requires.
            bmInputLeft = New Bitmap(bmJPS.Width / 2, bmJPS.Height, bmJPS.PixelFormat)

        Catch ex As Exception
            showException(ex, "loadJPS")
            showProgress("")
            Exit Sub
        End Try

        ' The resolution is copied only when both values are positive.
        If bmJPS.HorizontalResolution > 0 AndAlso bmJPS.VerticalResolution > 0 Then bmInputLeft.SetResolution(bmJPS.HorizontalResolution, bmJPS.VerticalResolution)

        'copy left half
        showProgress(tr("Converting image 1"), 0, ProgressBarStyle.Continuous)
        Try
            Dim g As Graphics = Graphics.FromImage(bmInputLeft)
            ' Drawing the full image at the origin of a half-width canvas keeps only the left
            ' half; the rest is clipped.
            g.DrawImageUnscaled(bmJPS, New Point(0, 0))
            g.Dispose()
            showProgress(tr("Showing image 1"), 0, ProgressBarStyle.Continuous)
        Catch ex As Exception
            showException(ex, "loadJPS")
            showProgress("")
            Exit Sub
        End Try

        showImageLeft()

        'copy right half
        showProgress(tr("Converting image 2"), 0, ProgressBarStyle.Continuous)
        bmInputright = New Bitmap(bmJPS.Width / 2, bmJPS.Height, bmJPS.PixelFormat)
        If bmJPS.HorizontalResolution > 0 AndAlso bmJPS.VerticalResolution > 0 Then bmInputright.SetResolution(bmJPS.HorizontalResolution, bmJPS.VerticalResolution)
        Try
            Dim g As Graphics = Graphics.FromImage(bmInputright)
            ' Shifting the source left by half its width brings its right half to the canvas
            ' origin.
            g.DrawImageUnscaled(bmJPS, New Point(-bmJPS.Width / 2, 0))
            g.Dispose()
        Catch ex As Exception
            showException(ex, "loadJPS.3")
            showProgress("")
            Exit Sub
        End Try
        ' The source is disposed only when both halves were made; the early exits above leave it
        ' to the garbage collector.
        bmJPS.Dispose()
        showProgress(tr("Showing image 2"), 0, ProgressBarStyle.Continuous)
        showImageRight()

        showProgress("")
    End Sub

    ''' <summary>
    ''' Splits a top-bottom stereo file: the top half becomes the left eye and the bottom half the
    ''' right eye. Each is full width and half height, so a 4000x4000 file gives two 4000x2000 eyes.
    ''' </summary>
    Private Sub loadTB(filename As String)
        Dim bmTB As Bitmap

        showProgress(tr("Loading image"), 0, ProgressBarStyle.Continuous)

        Try
            bmTB = New Bitmap(filename)
        Catch ex As Exception
            MsgBox(tr("%1\n\nImage not recognised or it is too big", ex.Message))
            showProgress("")
            Exit Sub
        End Try

        Try
            bmInputLeft = New Bitmap(bmTB.Width, bmTB.Height / 2, bmTB.PixelFormat)
        Catch ex As Exception
            showException(ex, "loadTB.1")
            showProgress("")
            Exit Sub
        End Try

        If bmTB.HorizontalResolution > 0 AndAlso bmTB.VerticalResolution > 0 Then bmInputLeft.SetResolution(bmTB.HorizontalResolution, bmTB.VerticalResolution)

        'copy left half
        showProgress(tr("Converting image 1"), 0, ProgressBarStyle.Continuous)
        Try
            Dim g As Graphics = Graphics.FromImage(bmInputLeft)
            g.DrawImageUnscaled(bmTB, New Point(0, 0))
            showProgress(tr("Showing image 1"), 0, ProgressBarStyle.Continuous)
        Catch ex As Exception
            showException(ex, "loadTB.2")
            showProgress("")
            Exit Sub
        End Try

        showImageLeft()

        'copy right half
        showProgress(tr("Converting image 2"), 0, ProgressBarStyle.Continuous)
        bmInputright = New Bitmap(bmTB.Width, bmTB.Height / 2, bmTB.PixelFormat)
        If bmTB.HorizontalResolution > 0 AndAlso bmTB.VerticalResolution > 0 Then bmInputright.SetResolution(bmTB.HorizontalResolution, bmTB.VerticalResolution)
        Try
            Dim g As Graphics = Graphics.FromImage(bmInputright)
            ' Moving the source up by half its height brings the bottom half to the canvas origin.
            g.DrawImageUnscaled(bmTB, New Point(0, -bmTB.Height / 2))
        Catch ex As Exception
            showException(ex, "loadTB.3")
            showProgress("")
            Exit Sub
        End Try
        showProgress(tr("Showing image 2"), 0, ProgressBarStyle.Continuous)
        showImageRight()

        showProgress("")
    End Sub

    ''' <summary>
    ''' Maps a fish-eye bitmap onto a 2:1 equirectangular canvas of 4·radius180·scale by
    ''' 2·radius180·scale. Example: radius180 of 1000 and scale 1 give 4000x2000. The parameter
    ''' hides the field of the same name, so the bitmap passed in, left or right eye, is the one
    ''' mapped. It returns Nothing if the source or target cannot be loaded into the cube map.
    ''' </summary>
    Public Function fisheyeToRectangular(bmInputLeft As Bitmap, scale As Single, pointAngleY As Single) As Bitmap
        If bmInputLeft Is Nothing Then Return Nothing
        Dim cubeMap As New clsCubemap

        cubeMap.fisheye = currentFisheye
        clearMemory()

        Dim bmLeft As New Bitmap(4 * currentFisheye.radius180 * scale, 2 * currentFisheye.radius180 * scale, bmInputLeft.PixelFormat)
        If bmInputLeft.HorizontalResolution > 0 AndAlso bmInputLeft.VerticalResolution > 0 Then bmLeft.SetResolution(bmInputLeft.HorizontalResolution, bmInputLeft.VerticalResolution)

        showProgress(tr("Reading left-eye image"), 2)
        If cubeMap.loadImageSource(bmInputLeft) = False Then
            'image has not been correctly created
            Return Nothing
        End If

        If Not cubeMap.loadImageTarget(bmLeft) Then
            'image has not been correctly created
            Return Nothing
        End If
        cubeMap.mapFisheyeToEquirectangular(2 * currentFisheye.radius180 * scale, currentFisheye, pointAngleY)
        ' The target is released before the source, the reverse of the order in which they were
        ' loaded.
        cubeMap.releaseTarget()
        cubeMap.releaseSource()

        Return bmLeft
    End Function

    ''' <summary>
    ''' Pads a partial panorama into a full 2:1 equirectangular canvas, painting the unseen area
    ''' with a sky colour above and a ground colour below. Example: a 3000x1500 image at 120° gives
    ''' width 3000·360/120 = 9000 and a 9000x4500 canvas. A 2:1 image at exactly 360° is returned as
    ''' it is.
    ''' </summary>
    Private Function toRectangular(bmInput As Bitmap, offsetY As Integer) As Bitmap
        clearMemory()

        If bmInput Is Nothing Then Return Nothing
        ' Without a numeric angle the input is handed on unchanged, so that toCube's own check
        ' refuses it.
        If Not IsNumeric(txtAngle.Text) Then Return bmInput

        'get dimensions
        Dim newwidth As Integer
        If Val(txtAngle.Text) = 360 Then
            newwidth = bmInput.Width
        Else
            ' The angle text is converted to a number implicitly for the division.
            newwidth = bmInput.Width * 360 / txtAngle.Text
        End If
        ' An odd source width makes the canvas one pixel narrower.
        If bmInput.Width Mod 2 = 1 Then newwidth -= 1

        Dim bmOut As Bitmap
        ' A 360° image that is not exactly 2:1 still goes through the padding, at its own width
        ' and half that as height.
        If 2 * bmInput.Height <> bmInput.Width Or CDbl(txtAngle.Text) <> 360 Then
            'convert to equirectangular view
            bmOut = New Bitmap(newwidth, newwidth * 0.5, bmInput.PixelFormat)
            If bmInput.HorizontalResolution > 0 AndAlso bmInput.VerticalResolution > 0 Then bmOut.SetResolution(bmInput.HorizontalResolution, bmInput.VerticalResolution)

            'determine average skycolour
            Dim col As Color, colRed As Double, colGR As Double, colBL As Double, colSky As Color, colGrnd As Color
            Dim pixelcount As Integer
            colRed = 0
            colGR = 0
            colBL = 0
            pixelcount = 0
            ' The sky colour is the root mean square of every fourth pixel on the top row of the
            ' field bmInputLeft, whichever bitmap is being padded. Example: samples with red 0 and
            ' 200 give sqrt(40000 \ 2) ≈ 141.
            For x = 0 To bmInputLeft.Width - 1 Step 4
                col = bmInputLeft.GetPixel(x, 0)
                colRed += CDbl(col.R) * col.R
                colGR += CDbl(col.G) * col.G
                colBL += CDbl(col.B) * col.B
                pixelcount += 1
            Next
            ' Each \ 1 truncates the square root to a whole number for Color.FromArgb.
            colSky = Color.FromArgb((Math.Sqrt(colRed \ pixelcount) \ 1), Math.Sqrt(colGR \ pixelcount) \ 1, (Math.Sqrt(colBL \ pixelcount) \ 1))

            'determine average groundcolour
            colRed = 0
            colGR = 0
            colBL = 0
            pixelcount = 0
            ' The ground colour is a plain mean of every fourth pixel on this bitmap's bottom row.
            ' For the same red samples, 0 and 200, it gives 100.
            For x = 0 To bmInput.Width - 1 Step 4
                col = bmInput.GetPixel(x, bmInput.Height - 1)
                colRed += col.R
                colGR += col.G
                colBL += col.B
                pixelcount += 1
            Next
            colGrnd = Color.FromArgb(colRed \ pixelcount, colGR \ pixelcount, colBL \ pixelcount)

            'extend and paint background
            Dim grfx As Graphics = Graphics.FromImage(bmOut)
            ' The split between sky and ground sits offsetY pixels below the canvas midline, so a
            ' positive offset grows the sky.
            grfx.FillRectangle(New SolidBrush(colSky), New RectangleF(0, 0, bmOut.Width, offsetY + bmOut.Height / 2))
            grfx.FillRectangle(New SolidBrush(colGrnd), New RectangleF(0, offsetY + bmOut.Height / 2, bmOut.Width, bmOut.Height / 2 - offsetY))

            ' The picture is centred horizontally and moved offsetY below vertical centre.
            ' Example: a 3000x1500 picture on 9000x4500 with offset 0 lands at (3000, 1500).
            grfx.DrawImageUnscaled(bmInput, New Point(0.5 * (bmOut.Width - bmInput.Width), offsetY + 0.5 * (bmOut.Height - bmInput.Height)))
        Else
            bmOut = bmInput
        End If

        Return bmOut
    End Function

    ''' <summary>
    ''' Stacks the left eye above the right eye on a canvas twice as tall. Example: two 4000x2000
    ''' eyes give 4000x4000. It returns Nothing, after a message, when either eye is missing or the
    ''' stacked height would exceed 16000.
    ''' </summary>
    Private Function toStereoTB(bmLeft As Bitmap, bmRight As Bitmap) As Bitmap
        If bmLeft Is Nothing Then
            MsgBox(tr("This output requires 2 input images"))
            Return Nothing
        End If
        If bmRight Is Nothing Then
            MsgBox(tr("This output requires 2 input images"))
            Return Nothing
        End If

        If 2 * bmLeft.Height > 16000 Then
            MsgBox(tr("Can't create side-by-side image. Total height exceeds 16000 pixels"))
            Return Nothing
        End If

        showProgress(tr("Merging images"), 50, ProgressBarStyle.Marquee)

        Dim bmOut As New Bitmap(bmLeft.Width, 2 * bmLeft.Height)
        ' The resolution comes from the field bmInputLeft, not from the bitmaps passed in.
        If bmInputLeft.HorizontalResolution > 0 AndAlso bmInputLeft.VerticalResolution > 0 Then bmOut.SetResolution(bmInputLeft.HorizontalResolution, bmInputLeft.VerticalResolution)
        Dim g As Graphics = Graphics.FromImage(bmOut)
        g.DrawImageUnscaled(bmLeft, New Point(0, 0))
        g.DrawImageUnscaled(bmRight, New Point(0, bmLeft.Height))

        showProgress("")
        Return bmOut
    End Function

    ''' <summary>
    ''' Places the left eye beside the right eye on a canvas twice as wide. Example: two 8000x4000
    ''' eyes give 16000x4000. It returns Nothing, after a message, when either eye is missing or the
    ''' width would exceed 32000.
    ''' </summary>
    Private Function toStereoSBS(bmLeft As Bitmap, bmRight As Bitmap) As Bitmap
        If bmLeft Is Nothing Then
            MsgBox(tr("This output requires 2 input images"))
            Return Nothing
        End If
        If bmRight Is Nothing Then
            MsgBox(tr("This output requires 2 input images"))
            Return Nothing
        End If

        If 2 * bmLeft.Width > 32000 Then
            MsgBox(tr("Can't create side-by-side image. Total width exceeds 32000 pixels"))
            Return Nothing
        End If

        showProgress(tr("Merging images"), 50, ProgressBarStyle.Marquee)

        Dim bmOut As New Bitmap(2 * bmLeft.Width, bmLeft.Height)
        If bmInputLeft.HorizontalResolution > 0 AndAlso bmInputLeft.VerticalResolution > 0 Then bmOut.SetResolution(bmInputLeft.HorizontalResolution, bmInputLeft.VerticalResolution)
        Dim g As Graphics = Graphics.FromImage(bmOut)
        g.DrawImageUnscaled(bmLeft, New Point(0, 0))
        g.DrawImageUnscaled(bmRight, New Point(bmLeft.Width, 0))

        showProgress("")
        Return bmOut
    End Function

    ''' <summary>
    ''' Renders six cube faces per eye, as one horizontal strip or as one bitmap per face, and fills
    ''' fileExtendSuggestion with one suffix per returned bitmap. Example: a sphere input of
    ''' 4000x2000 gives faces of 1000 pixels, capped by the chosen cube size. A single-file stereo
    ''' result is a 12000x1000 strip. It returns Nothing after a message on a non-24-bit input, a
    ''' bad angle, an oversized face, or a failed source or target load.
    ''' </summary>
    Private Function toCube(seperateFiles As Boolean, bmLeft As Bitmap, bmRight As Bitmap, ByRef fileExtendSuggestion() As String) As Bitmap()
        If bmLeft Is Nothing Then Return Nothing
        Dim faceCount As Integer = 6
        Dim bmOutputCube() As Bitmap
        Dim lastprogress As Integer
        Dim faceSize As Integer
        If optInputPlanar.Checked Then
            ' A planar face takes the full image height; a sphere or fish-eye face takes half of
            ' it.
            faceSize = bmLeft.Height
        Else
            faceSize = bmLeft.Height / 2
        End If

        'clean up memory
        clearMemory()


        'check image type
        If bmLeft.PixelFormat <> PixelFormat.Format24bppRgb Then
            MsgBox(tr("Cubemaps are only supported for 24 bit images"))
            Return Nothing
        End If

        'check requested output size
        If faceSize > Val(cmbCubeSize.Text) Then faceSize = Val(cmbCubeSize.Text)
        If Not IsNumeric(txtAngle.Text) Then
            MsgBox(tr("Enter a value for angle"))
            Return Nothing
        End If
        If optInputPlanar.Checked Then
            ' Planar input needs an angle above 0 and no more than 179. The accepted value becomes
            ' the stored default for later planar files.
            If Val(txtAngle.Text) <= 0 Or Val(txtAngle.Text) > 179 Then
                MsgBox(tr("Enter a value for angle between 0 and 179"))
                Return Nothing
            End If
            defaults.planar_Angle = txtAngle.Text
        End If

        'determine view angle
        Dim viewAngle As Single = Val(txtAngle.Text)
        If optInputSphere.Checked Then viewAngle = 360

        'determine number of input images
        Dim pairCount As Integer = 1
        If Not bmRight Is Nothing Then pairCount = 2
        If seperateFiles Then
            faceCount = 1
            ReDim bmOutputCube(6 * pairCount - 1)
        Else
            ReDim bmOutputCube(0)
            If Not bmRight Is Nothing Then
                faceCount = 12
                ' A strip holds faceCount faces side by side, so these caps bound its width: 12 ×
                ' 5000 = 60000 for stereo and 6 × 8000 = 48000 for mono.
                If faceSize > 5000 Then
                    MsgBox(tr("The maximum cube face size is %1 pixels", 5000))
                    Return Nothing
                End If
            Else
                faceCount = 6
                If faceSize > 8000 Then
                    MsgBox(tr("The maximum cube face size is %1 pixels", 8000))
                    Return Nothing
                End If
            End If
        End If

        defaults.cubemap_Size = cmbCubeSize.Text
        defaults.cubemap_singlefile = Not seperateFiles

        'setup cubemapping
        Dim cubemap As New clsCubemap
        showProgress(tr("Initialising"))

        'reserve memory for output
        If Not seperateFiles Then
            ' A single strip is faceCount·faceSize wide and is the one render target for both
            ' eyes.
            bmOutputCube(0) = New Bitmap(faceCount * faceSize, faceSize)
            If bmInputLeft.HorizontalResolution > 0 AndAlso bmInputLeft.VerticalResolution > 0 Then bmOutputCube(0).SetResolution(bmInputLeft.HorizontalResolution, bmInputLeft.VerticalResolution)
        Else
            For j = 0 To 6 * pairCount - 1
                bmOutputCube(j) = New Bitmap(faceSize, faceSize)
                If bmInputLeft.HorizontalResolution > 0 AndAlso bmInputLeft.VerticalResolution > 0 Then bmOutputCube(j).SetResolution(bmInputLeft.HorizontalResolution, bmInputLeft.VerticalResolution)
            Next
        End If

        showProgress(tr("Reading left-eye image"), 2)
        'switch images
        If cubemap.loadImageSource(bmLeft) = False Then
            'image has not been correctly created
            toCube = Nothing
            Exit Function
        End If


        If Not seperateFiles Then
            showProgress(tr("Creating image"), 4)
            If Not cubemap.loadImageTarget(bmOutputCube(0)) Then
                'image has not been correctly created
                toCube = Nothing
                Exit Function
            End If
        End If

        showProgress(tr("Transforming face %1", 1), 4)
        lastprogress = ProgressBar1.Value
        'loop over sides
        Dim widthAngle As Single = viewAngle / 360 * 2 * Math.PI
        Dim heightAngle As Single = viewAngle * bmLeft.Height / bmLeft.Width / 360 * 2 * Math.PI
        For pair As Integer = 0 To pairCount - 1
            'switch images
            If pair = 1 Then
                ' The second eye replaces the source, while the strip target stays loaded.
                cubemap.loadImageSource(bmRight)
            End If
            ' Loop face order 0–5 fills strip slots 0, 5, 1, 4, 2, 3, each plus 6 for the right
            ' eye. Its x offset is bmindex·faceSize, so with 2000-pixel faces the right eye's face
            ' 2 starts at 7·2000 = 14000. In separate files, face i goes to bitmap 6·pair + i,
            ' named with suffix f, r, b, l, u or d in that order.
            For face As Integer = 0 To 5
                showProgress(tr("Transforming face %1", 6 * pair + face), lastprogress + (100 - lastprogress) * (6 * pair + (face)) / (6 * pairCount))
                Dim bmindex As Integer
                Dim rotation As Single
                Dim zen As Single
                If face = 0 Then
                    bmindex = 6 * pair + (0)
                    rotation = -Math.PI / 2
                End If
                If face = 1 Then
                    bmindex = 6 * pair + (5)
                    rotation = 0
                End If

                If face = 2 Then
                    bmindex = 6 * pair + (1)
                    rotation = Math.PI / 2
                End If
                If face = 3 Then
                    bmindex = 6 * pair + (4)
                    rotation = Math.PI
                End If

                'north/south pole
                If face = 4 Then
                    bmindex = 6 * pair + (2)
                    rotation = Math.PI
                    zen = 1
                    ' Separate pole files use rotations turned a quarter further (3π/2 and π/2
                    ' instead of π and 0).
                    If seperateFiles Then rotation = 3 * Math.PI / 2
                End If
                If face = 5 Then
                    bmindex = 6 * pair + (3)
                    rotation = 0
                    zen = -1
                    If seperateFiles Then rotation = Math.PI / 2
                End If

                'switch target
                If seperateFiles Then
                    ' Each separate file holds a single face, so the face is drawn at x offset 0.
                    bmindex = 0
                    If Not cubemap.loadImageTarget(bmOutputCube(6 * pair + face)) Then
                        'image has not been correctly created
                        toCube = Nothing
                        Exit Function
                    End If
                End If
                If optInputSphere.Checked Then
                    If face < 4 Then
                        cubemap.mapSphereToCube(bmindex * faceSize, faceSize, rotation, widthAngle, heightAngle)
                    Else
                        cubemap.mapSphereToCubePole(bmindex * faceSize, faceSize, rotation, zen, widthAngle, heightAngle)
                    End If
                ElseIf optInputPlanar.Checked Then
                    ' Focal length in pixels from the horizontal angle: 0.5·width / tan(angle/2).
                    ' Example: 4000 wide at 90° gives 2000. Planar input fills only the four side
                    ' faces; the pole faces are left as allocated.
                    Dim focal As Single = 0.5 * bmLeft.Width / Math.Tan((0.5 * Val(txtAngle.Text)) / 360 * 2 * Math.PI)
                    If face < 4 Then cubemap.mapPlanarToCube(bmindex * faceSize, faceSize, rotation, focal)
                ElseIf optInputFisheye.Checked Then
                    Dim focal As Single = 0.5 * bmLeft.Width / Math.Tan((0.5 * Val(txtAngle.Text)) / 360 * 2 * Math.PI)
                    cubemap.fisheye = currentFisheye
                    If face < 4 Then
                        cubemap.mapFisheyeToCube(bmindex * faceSize, faceSize, rotation, focal)
                    Else
                        cubemap.mapFisheyeToCubePole(bmindex * faceSize, faceSize, rotation, zen, focal)
                    End If
                End If
                ' finishingPass averages the supersampled faces before they reach a bitmap: after
                ' each face for separate files, else once per eye after all six faces. Fish-eye
                ' faces write their target directly and skip it.
                If seperateFiles And Not optInputFisheye.Checked Then cubemap.finishingPass()
                If seperateFiles Then cubemap.releaseTarget()
            Next 'face
            If Not seperateFiles And Not optInputFisheye.Checked Then cubemap.finishingPass()
            cubemap.releaseSource()
        Next 'pair
        ' For a single strip the shared target is released once, after both eyes are drawn.
        If Not seperateFiles Then cubemap.releaseTarget()

        'suggest file names
        If seperateFiles Then
            If pairCount = 1 Then
                ReDim fileExtendSuggestion(5)
                fileExtendSuggestion(0) = "_f"
                fileExtendSuggestion(1) = "_r"
                fileExtendSuggestion(2) = "_b"
                fileExtendSuggestion(3) = "_l"
                fileExtendSuggestion(4) = "_u"
                fileExtendSuggestion(5) = "_d"
            Else
                ReDim fileExtendSuggestion(11)
                fileExtendSuggestion(0) = "_1_f"
                fileExtendSuggestion(1) = "_1_r"
                fileExtendSuggestion(2) = "_1_b"
                fileExtendSuggestion(3) = "_1_l"
                fileExtendSuggestion(4) = "_1_u"
                fileExtendSuggestion(5) = "_1_d"
                fileExtendSuggestion(6) = "_2_f"
                fileExtendSuggestion(7) = "_2_r"
                fileExtendSuggestion(8) = "_2_b"
                fileExtendSuggestion(9) = "_2_l"
                fileExtendSuggestion(10) = "_2_u"
                fileExtendSuggestion(11) = "_2_d"
            End If
        Else
            ReDim fileExtendSuggestion(0)
            fileExtendSuggestion(0) = "_cube"
        End If

        Return bmOutputCube

    End Function

    ''' <summary>
    ''' Fills bmOutputMain according to the input and output options. It returns the number of
    ''' bitmaps to save: 0 on failure, the face count for cube output, and 1 otherwise, even when
    ''' two eye slots are filled. And binds tighter than Or in these conditions, so the last branch
    ''' is "equirectangular output, or cube output from non-planar input".
    ''' </summary>
    Private Function create(ByRef fileExtendSuggestion() As String) As Integer
        If bmInputLeft Is Nothing Then
            MsgBox(tr("Please select an image for the left eye"))
            Return 0
        End If

        For i = 0 To bmOutputMain.GetUpperBound(0)
            bmOutputMain(i) = Nothing
        Next

        picOutputMain.Image = Nothing
        picOutputMain.Refresh()
        picOutputRight.Image = Nothing
        picOutputRight.Refresh()

        'clear memory
        clearMemory()

        If optOutputUnchanged.Checked Then
            defaults.projection = "UNCHANGED"
            If optOutputStereoLR.Checked Then
                ' The slots refer to the input Bitmap objects themselves; no copy is made.
                bmOutputMain(0) = bmInputLeft
                bmOutputMain(1) = bmInputright
                defaults.unchanged_layout = "SEPERATE"
            ElseIf optOutputStereoTB.Checked Then
                defaults.unchanged_layout = "TB"
                bmOutputMain(0) = toStereoTB(bmInputLeft, bmInputright)
            ElseIf optOutputStereoSBS.Checked Then
                defaults.unchanged_layout = "SBS"
                bmOutputMain(0) = toStereoSBS(bmInputLeft, bmInputright)
            End If
        ElseIf optOutputCube.Checked And optInputPlanar.Checked Then
            ' Planar input goes to toCube untouched, because toCube projects it directly by its
            ' focal length.
            bmOutputMain(0) = bmInputLeft
            If bmInputright IsNot Nothing Then bmOutputMain(1) = bmInputright
        ElseIf optOutputRect.Checked And optInputFisheye.Checked Then
            bmOutputMain(0) = fisheyeToRectangular(bmInputLeft, 1, 0)
            If bmInputright IsNot Nothing Then bmOutputMain(1) = fisheyeToRectangular(bmInputright, 1, 0)
        ElseIf optOutputRect.Checked Or optOutputCube.Checked And optInputPlanar.Checked = False Then
            bmOutputMain(0) = toRectangular(bmInputLeft, -viewPointY)
            If bmInputright IsNot Nothing Then bmOutputMain(1) = toRectangular(bmInputright, -viewPointY)

        End If

        If optOutputRect.Checked Then
            defaults.projection = "360X180"
            If optOutputStereoLR.Checked Then defaults.sphere_layout = "SEPERATE"
            ' Equirectangular stereo is merged into slot 0 and slot 1 is cleared, so only the
            ' merged image is shown and saved.
            If optOutputStereoTB.Checked Then
                defaults.sphere_layout = "TB"
                bmOutputMain(0) = toStereoTB(bmOutputMain(0), bmOutputMain(1))
                bmOutputMain(1) = Nothing
            End If
            If optOutputStereoSBS.Checked Then
                defaults.sphere_layout = "SBS"
                bmOutputMain(0) = toStereoSBS(bmOutputMain(0), bmOutputMain(1))
                bmOutputMain(1) = Nothing
            End If

        End If

        If optOutputCube.Checked Then
            defaults.projection = "CUBEMAP"
            Dim images() As Bitmap
            ' Cube output starts from whatever the branches above placed in slots 0 and 1.
            images = Me.toCube(optCubeSep.Checked, bmOutputMain(0), bmOutputMain(1), fileExtendSuggestion)
            If images Is Nothing Then Return 0

            For j = 0 To images.GetUpperBound(0)
                bmOutputMain(j) = images(j)
            Next

            ' Slots beyond the returned faces are emptied so that showOutput hides faces left over
            ' from an earlier conversion.
            For j = images.GetUpperBound(0) + 1 To 11
                bmOutputMain(j) = Nothing
            Next
            Return images.GetUpperBound(0) + 1
        End If

        Return 1
    End Function

    ''' <summary>
    ''' Displays the outputs: slot 0 in the main box scaled to its aspect, slot 1 beside it, and
    ''' slots 2 to 11 in extra boxes laid out to the right. Boxes for empty slots are hidden.
    ''' </summary>
    Private Sub showOutput()
        picOutputMain.Image = bmOutputMain(0)
        If bmOutputMain(0) IsNot Nothing Then
            picOutputMain.Width = picOutputMain.Height * bmOutputMain(0).Width / bmOutputMain(0).Height
            picOutputRight.Left = picOutputMain.Right + 8
            picOutputMain.SizeMode = PictureBoxSizeMode.StretchImage
            picOutputMain.Visible = True
            picOutputMain.Refresh()
        Else
            picOutputMain.Visible = False
        End If


        If bmOutputMain(1) IsNot Nothing Then
            picOutputRight.Image = bmOutputMain(1)
            picOutputRight.Height = picOutputMain.Height
            picOutputRight.Width = picOutputMain.Height * bmOutputMain(1).Width / bmOutputMain(1).Height
            picOutputRight.SizeMode = PictureBoxSizeMode.StretchImage
            picOutputRight.Visible = True
            picOutputRight.Refresh()
        Else
            picOutputRight.Visible = False
        End If

        'rest of the output
        'clear old output
        For j = 0 To bmOutputMain.GetUpperBound(0) - 2
            If bmOutputMain(j + 2) IsNot Nothing Then
                If picOutputRest(j) Is Nothing Then
                    picOutputRest(j) = New PictureBox
                    Panel4.Controls.Add(picOutputRest(j))
                End If
                picOutputRest(j).Image = bmOutputMain(j + 2)
                picOutputRest(j).Height = picOutputMain.Height
                ' Box j is placed at a step of main box width + 8. Its width follows slot 1's
                ' aspect, which matches every slot when separate cube faces are all square.
                picOutputRest(j).Left = picOutputRight.Right + 8 + (8 + picOutputMain.Width) * j
                picOutputRest(j).Width = picOutputMain.Height * bmOutputMain(1).Width / bmOutputMain(1).Height
                picOutputRest(j).SizeMode = PictureBoxSizeMode.StretchImage
                picOutputRest(j).Visible = True
                picOutputRest(j).Refresh()
            Else
                If picOutputRest(j) IsNot Nothing Then
                    picOutputRest(j).Visible = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the bare name used to suggest output files. It takes the last path segment, keeps
    ''' the text before its first dot, and strips a trailing "_left" or "_right". Example:
    ''' "C:\pics\beach_left.v2.jpg" gives "beach".
    ''' </summary>
    Private Function getCore(filename As String) As String
        Dim path = ""
        Dim words() As String = Split(filename, IO.Path.DirectorySeparatorChar)
        For i As Integer = 1 To words.GetUpperBound(0) - 1
            path += IO.Path.DirectorySeparatorChar + words(i)
        Next
        Dim core() As String = Split(words(words.GetUpperBound(0)), ".")
        Dim str As String = core(0)
        If Strings.Right(str, 5) = "_left" Then
            str = Mid(str, 1, Len(str) - 5)
        ElseIf Strings.Right(str, 6) = "_right" Then
            str = Mid(str, 1, Len(str) - 6)
        End If

        Return str
    End Function

    Private Sub saveSetup()
    End Sub

    ''' <summary>
    ''' Checks the options and the image sizes, runs create, shows the result, then asks where to
    ''' save. Files are written as JPEG unless the chosen name matches *.png or *.tif.
    ''' </summary>
    Private Sub cmdConvert_Click(sender As Object, e As EventArgs) Handles cmdConvert.Click
        Dim imgFormat As ImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg

        saveSetup()

        If optInputPlanar.Checked And optOutputRect.Checked Then
            MsgBox(tr("Combining planar input and equirectangular output is not supported."))
            Exit Sub
        End If
        ' When both eyes are present they must match in width and height, because the merges and
        ' the cube strip assume equal eyes.
        If (bmInputLeft IsNot Nothing) And (bmInputright IsNot Nothing) Then
            If (bmInputLeft.Width <> bmInputright.Width) Or (bmInputLeft.Height <> bmInputright.Height) Then
                MsgBox(tr("Images have unequal size"))
                Exit Sub
            End If
        End If

        Dim fileExtendSuggestion() As String
        Dim count As Integer = create(fileExtendSuggestion)
        showOutput()

        ' Nothing is offered for saving when the conversion produced no image or create reported
        ' zero outputs.
        If bmOutputMain(0) Is Nothing Then Exit Sub
        If count = 0 Then Exit Sub

        Dim core = getCore(filenameInputLeft)
        If optOutputUnchanged.Checked Or optOutputRect.Checked Then
            If optOutputStereoSBS.Checked Then
                SaveFileDialog1.FileName = getCore(filenameInputLeft) + "_sbs"
            End If
            If optOutputStereoTB.Checked Then
                SaveFileDialog1.FileName = getCore(filenameInputLeft) + "_tb"
            End If
            If optOutputStereoLR.Checked Then
                SaveFileDialog1.FileName = getCore(filenameInputLeft)
            End If
        End If
        If optOutputCube.Checked Then
            If optCubeSep.Checked = False Then SaveFileDialog1.FileName = getCore(filenameInputLeft)
            If optCubeSep.Checked Then SaveFileDialog1.FileName = getCore(filenameInputLeft)
        End If

        SaveFileDialog1.InitialDirectory = defaults.savePath
        SaveFileDialog1.Filter = "Image (*.jpg)|*.jpg|Image (*.png)|*.png|Tiff (*.tif)|*.tif"

        showProgress("")
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            If SaveFileDialog1.FileName Like "*.png" Then imgFormat = System.Drawing.Imaging.ImageFormat.Png
            If SaveFileDialog1.FileName Like "*.tif" Then imgFormat = Imaging.ImageFormat.Tiff

            defaults.savePath = IO.Path.GetDirectoryName(SaveFileDialog1.FileName)

            showProgress("Saving image")
            ' The base name is recomputed from the chosen file, so a name typed as "x_left.jpg"
            ' still yields x_left and x_right files.
            core = getCore(SaveFileDialog1.FileName)
            Dim path As String = ""
            ' The extension is the text after the last dot of the chosen name. The folder is
            ' rebuilt from every path segment except the last.
            Dim ext() As String = Split(SaveFileDialog1.FileName, ".")
            Dim extension = ext(ext.GetUpperBound(0))
            Dim words1() As String = Split(SaveFileDialog1.FileName, IO.Path.DirectorySeparatorChar)
            path = words1(0)
            For i As Integer = 1 To words1.GetUpperBound(0) - 1
                path += IO.Path.DirectorySeparatorChar + words1(i)
            Next

            Dim str2 As String
            If optOutputUnchanged.Checked Then
                If optOutputStereoLR.Checked Then
                    If bmOutputMain IsNot Nothing Then
                        str2 = path + IO.Path.DirectorySeparatorChar + core + "_left." + extension
                        ' Separate unchanged output writes the input bitmaps themselves under the
                        ' _left and _right names.
                        bmInputLeft.Save(str2, imgFormat)
                    End If
                    If bmOutputMain(1) IsNot Nothing Then
                        str2 = path + IO.Path.DirectorySeparatorChar + core + "_right." + extension
                        bmInputright.Save(str2, imgFormat)
                    End If
                End If
                If optOutputStereoSBS.Checked Then
                    bmOutputMain(0).Save(SaveFileDialog1.FileName, imgFormat)
                ElseIf optOutputStereoTB.Checked Then
                    bmOutputMain(0).Save(SaveFileDialog1.FileName, imgFormat)
                End If
            End If
            If optOutputRect.Checked Then
                If optOutputStereoLR.Checked Then
                    If bmOutputMain IsNot Nothing Then
                        str2 = path + IO.Path.DirectorySeparatorChar + core + "_left." + extension
                        bmOutputMain(0).Save(str2, imgFormat)
                    End If
                    If bmOutputMain(1) IsNot Nothing Then
                        str2 = path + IO.Path.DirectorySeparatorChar + core + "_right." + extension
                        bmOutputMain(1).Save(str2, imgFormat)
                    End If
                End If
                If optOutputStereoSBS.Checked Then
                    bmOutputMain(0).Save(SaveFileDialog1.FileName, imgFormat)
                ElseIf optOutputStereoTB.Checked Then
                    bmOutputMain(0).Save(SaveFileDialog1.FileName, imgFormat)
                End If
            End If
            If optOutputCube.Checked Then
                'string the file name on the end
                For i As Integer = 0 To count - 1
                    ' One file is written per returned bitmap. Example: "D:\out\room.jpg" as
                    ' separate mono faces gives room_f.jpg through room_d.jpg in D:\out.
                    str2 = path + IO.Path.DirectorySeparatorChar + core + fileExtendSuggestion(i) + "." + extension
                    bmOutputMain(i).Save(str2, imgFormat)
                Next
            End If

            showProgress("")
        End If

    End Sub

    ''' <summary>
    ''' Splits an MPO into two eyes. The left eye is the first JPEG in the file; the right eye
    ''' starts at the last later position where a JPEG start-of-image marker (FF D8) is followed by
    ''' an APP1 marker (FF E1). The scan begins at offset 1 so that the first image's own marker is
    ''' skipped. If no later marker is found, the offset stays 0 and the right eye decodes the same
    ''' image as the left.
    ''' </summary>
    Private Sub loadMPO(filename As String)
        'load normally
        bmInputLeft = New Bitmap(filename)

        'chop image into two JPGs
        Dim ar() As Byte = IO.File.ReadAllBytes(filename)
        Dim startOfSecondEye As Integer = 0
        For i As Integer = 1 To ar.GetUpperBound(0) - 3
            If ar(i) = &HFF AndAlso ar(i + 1) = &HD8 AndAlso ar(i + 2) = &HFF AndAlso ar(i + 3) = &HE1 Then
                startOfSecondEye = i
            End If
        Next

        ' The memory streams are left open, which GDI+ needs for as long as a bitmap built from a
        ' stream is in use.
        Dim leftStream As New IO.MemoryStream(ar)
        bmInputLeft.Dispose()
        bmInputLeft = New Bitmap(leftStream)
        showImageLeft()

        Dim rightStream As New IO.MemoryStream(ar, startOfSecondEye, ar.GetUpperBound(0) + 1 - startOfSecondEye)
        bmInputright = New Bitmap(rightStream)
        showImageRight()

    End Sub

    ''' <summary>
    ''' Loads a Cardboard photosphere. The visible JPEG becomes the left eye. An external xmp.exe in
    ''' the application folder prints the file's XMP; the base64 GImage:Data value in it becomes the
    ''' right eye, and GPano fields set the angle and the vertical offset.
    ''' </summary>
    Private Sub loadCardboard(filename As String)
        'read left image with XMP data in it
        bmInputLeft = New Bitmap(filename)
        showImageLeft()

        'call exif
        Dim pi As ProcessStartInfo = New ProcessStartInfo()
        pi.Arguments = """" & filename & """"
        pi.FileName = Application.StartupPath + IO.Path.DirectorySeparatorChar + "xmp.exe"
        pi.RedirectStandardOutput = True
        pi.RedirectStandardError = True
        pi.UseShellExecute = False
        pi.WindowStyle = ProcessWindowStyle.Hidden
        pi.CreateNoWindow = True
        Dim p1 As Process = Process.Start(pi)
        ' Standard error is drained unread, so that a full pipe cannot stall the helper.
        p1.BeginErrorReadLine()
        ' Standard output is read to its end before WaitForExit, so the helper is never left
        ' blocked on a full output pipe.
        Dim xmp As String = p1.StandardOutput.ReadToEnd()
        p1.WaitForExit()
        p1.Close()
        Dim start As Integer
        ' InStr returns 0 when the tag is missing, which makes start exactly 15, the tag's own
        ' length; the test below therefore treats only start > 15 as found.
        start = InStr(xmp, "GImage:Data = """) + Len("GImage:Data = """)
        ' With -debug on the command line, the raw XMP is written to debug.txt in the current
        ' folder.
        If InStr(Command(), "-debug") > 0 Then
            Try

                Dim sw As System.IO.StreamWriter = System.IO.File.CreateText("debug.txt")
                sw.Write(xmp)
                sw.Close()

            Catch ex As Exception

                showException(ex, "loadCardboard")

            End Try
        End If

        If start > 15 Then
            Dim finish As Integer = InStr(start, xmp, """")
            Dim d As String = Mid(xmp, start, finish - start)
            ' Pads the base64 text to a multiple of 4 characters. Example: length 10 gives c = 2
            ' and appends "==", while length 12 gives c = 4 and appends nothing.
            Dim c As Integer = (4 - (Len(d) Mod 4))
            If c < 4 Then d += Strings.Left("====", c)

            Dim ar() As Byte = System.Convert.FromBase64String(d)

            Dim rightStream As New IO.MemoryStream(ar)
            bmInputright = New Bitmap(rightStream)

        Else
            showError(filename, tr("Not a cardboard image"))
            bmInputright = Nothing
        End If

        'get info from XMP data
        Dim CroppedAreaImageWidth As Integer = xmpGetValue(xmp, "GPano:CroppedAreaImageWidthPixels")
        Dim FullPanoWidth As Integer = xmpGetValue(xmp, "GPano:FullPanoWidthPixels")
        Dim horizontalAngle As Single = 360
        ' A cropped panorama covers a proportional share of 360°. Example: 6000 of 9000 pixels
        ' gives 240. Missing fields read as 0 and leave 360.
        If CroppedAreaImageWidth > 0 And FullPanoWidth > 0 And CroppedAreaImageWidth <> FullPanoWidth Then
            horizontalAngle = 360 * CroppedAreaImageWidth / FullPanoWidth
            txtAngle.Text = Format(horizontalAngle, "0.0")
        End If
        txtAngle.Text = horizontalAngle

        Dim CroppedAreaTop As Integer = xmpGetValue(xmp, "GPano:CroppedAreaTopPixels")
        Dim FullPanoHeight As Integer = xmpGetValue(xmp, "GPano:FullPanoHeightPixels")
        Dim CroppedAreaImageHeight As Integer = xmpGetValue(xmp, "GPano:CroppedAreaImageHeightPixels")
        ' How far the crop's centre sits below the full panorama's centre. Example: full height
        ' 4000, crop height 2000 and top 1200 give 1200 − 1000 = 200, so viewPointY is −200 and
        ' toRectangular draws the picture 200 pixels below centre.
        Dim CenterOffset As Integer = CroppedAreaTop - 0.5 * (FullPanoHeight - CroppedAreaImageHeight)
        viewPointY = -CenterOffset
        showImageRight()

    End Sub

    ''' <summary>
    ''' Finds "name = " in the XMP text and hands the 80 characters starting there, trimmed, to
    ''' Piece with a double quote as delimiter. A name that is not present yields "0", so numeric
    ''' callers get zero.
    ''' </summary>
    Private Function xmpGetValue(ByRef xmp As String, varname As String) As String
        Dim n As Integer
        Dim Res As String
        n = InStr(xmp, varname + " = ")
        If n > 0 Then
            Res = Piece(Trim(Mid(xmp, n, 80)), """", 2, 0)
        Else
            Res = "0"
        End If
        Return Res
    End Function

    ''' <summary>
    ''' Shows the left eye at the box's fixed height with a width matching its aspect, moves the
    ''' right box beside it, and writes the size label. Megapixels are added from 2 MP up. Example:
    ''' 4000x2000 shows "4000 x 2000 (8 MP)".
    ''' </summary>
    Private Sub showImageLeft()
        lblSize.Text = ""
        picInputLeft.Image = bmInputLeft
        If bmInputLeft IsNot Nothing Then
            picInputLeft.Width = picInputLeft.Height * bmInputLeft.Width / bmInputLeft.Height
            picInputRight.Left = picInputLeft.Right + 8
            lblSize.Text = bmInputLeft.Width & " x " & bmInputLeft.Height
            Dim mp As Double = bmInputLeft.Width * bmInputLeft.Height / 1000000
            If mp >= 2 Then lblSize.Text += " (" & Format(mp, "0") & " MP)"
        End If
        ' The right box is repainted because its position may just have changed.
        picInputRight.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the right eye at the left box's height and its own aspect, or the drop placeholder
    ''' when there is none.
    ''' </summary>
    Private Sub showImageRight()
        If bmInputright Is Nothing Then
            showDropRight()
            Exit Sub
        End If
        picInputRight.Image = bmInputright
        picInputRight.Height = picInputLeft.Height
        picInputRight.Width = picInputLeft.Height * bmInputright.Width / bmInputright.Height
        picInputRight.Refresh()
    End Sub

    ''' <summary>
    ''' The filter offers JPEG/MPO, Cardboard and all files. The choice is loaded like a drop
    ''' outside the right box.
    ''' </summary>
    Private Sub mnuOpen_Click(sender As Object, e As EventArgs) Handles mnuOpen.Click
        OpenFileDialog1.InitialDirectory = defaults.openPath
        OpenFileDialog1.Filter = tr("Image") & " (*.jpg;*.mpo)|*.jpg;*.mpo|Google Cardboard(*.vr.jpg)|*.vr.jpg|" & tr("All files") & "|*.*"
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dropfile(OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Only the first dropped path is used. Drop coordinates are in screen space, so they are
    ''' compared with the right box's corners converted to screen space; a drop inside it loads the
    ''' right eye and any other drop loads through dropfile.
    ''' </summary>
    Private Sub frmMain_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim paths() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If paths Is Nothing OrElse paths.GetUpperBound(0) < 0 Then
            Exit Sub
        Else
            If (e.X > picInputRight.PointToScreen(New Point(0, 0)).X And e.X < picInputRight.PointToScreen(New Point(picInputRight.Width, 0)).X) And (e.Y >= picInputRight.PointToScreen(New Point(0, 0)).Y And e.Y < picInputRight.PointToScreen(New Point(0, picInputRight.Height)).Y) Then
                dropfileRight(paths(0))
            Else
                dropfile(paths(0))
            End If
        End If
    End Sub

    Private Sub frmMain_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Any dragged data is accepted as a copy; DragDrop ignores drops that carry no file list.
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub showError(filename As String, msg As String)
        MsgBox(msg)
    End Sub

    ''' <summary>
    ''' When Unchanged output is chosen, this shows the stereo frame and restores the stored layout.
    ''' A stored value that matches none of the three keeps the current layout choice.
    ''' </summary>
    Private Sub optOutputUnchanged_CheckedChanged(sender As Object, e As EventArgs) Handles optOutputUnchanged.CheckedChanged
        If CType(sender, RadioButton).Checked Then
            optOutputStereoLR.Enabled = True
            optOutputStereoSBS.Enabled = True
            optOutputStereoTB.Enabled = True
            frameStereo.Visible = True
            frameCubemap.Visible = False
            If defaults.unchanged_layout = "SEPERATE" Then optOutputStereoLR.Checked = True
            If defaults.unchanged_layout = "SBS" Then optOutputStereoSBS.Checked = True
            If defaults.unchanged_layout = "TB" Then optOutputStereoTB.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the Unchanged handler, but it restores the layout stored for equirectangular output.
    ''' </summary>
    Private Sub optOutputRect_CheckedChanged(sender As Object, e As EventArgs) Handles optOutputRect.CheckedChanged
        If CType(sender, RadioButton).Checked Then
            optOutputStereoLR.Enabled = True
            optOutputStereoSBS.Enabled = True
            optOutputStereoTB.Enabled = True
            frameStereo.Visible = True
            frameCubemap.Visible = False
            If defaults.sphere_layout = "SEPERATE" Then optOutputStereoLR.Checked = True
            If defaults.sphere_layout = "SBS" Then optOutputStereoSBS.Checked = True
            If defaults.sphere_layout = "TB" Then optOutputStereoTB.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Cube output takes no stereo layout, so those options are disabled, and the single-file or
    ''' separate-files choice is restored from defaults.
    ''' </summary>
    Private Sub optOutputCube_CheckedChanged(sender As Object, e As EventArgs) Handles optOutputCube.CheckedChanged
        If CType(sender, RadioButton).Checked Then
            optOutputStereoLR.Enabled = False
            optOutputStereoSBS.Enabled = False
            optOutputStereoTB.Enabled = False
            optCubeSingle.Checked = defaults.cubemap_singlefile
            optCubeSep.Checked = Not defaults.cubemap_singlefile
            frameStereo.Visible = False
            frameCubemap.Visible = True
        End If
    End Sub

    Private Sub lblSize_Click(sender As Object, e As EventArgs) Handles lblSize.Click

    End Sub

    ''' <summary>
    ''' The focal-length display applies to planar input only. Choosing fish-eye changes neither
    ''' label.
    ''' </summary>
    Private Sub optInputSphere_CheckedChanged(sender As Object, e As EventArgs) Handles optInputSphere.CheckedChanged
        If optInputSphere.Checked Then
            lblFocal.Visible = False
            Label6.Visible = False
        End If
    End Sub

    Private Sub optInputPlanar_CheckedChanged(sender As Object, e As EventArgs) Handles optInputPlanar.CheckedChanged
        If optInputPlanar.Checked Then
            lblFocal.Visible = True
            Label6.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Shows an equivalent focal length for planar angles strictly between 0 and 180, as 18 /
    ''' tan(angle/2). Example: 90° gives 18 mm and 60° gives about 31 mm. Any other case shows "-".
    ''' </summary>
    Private Sub txtAngle_TextChanged(sender As Object, e As EventArgs) Handles txtAngle.TextChanged
        lblFocal.Text = "-"
        Try
            If optInputPlanar.Checked Then
                If IsNumeric(txtAngle.Text) AndAlso (Val(txtAngle.Text) > 0 And Val(txtAngle.Text) < 180) Then
                    lblFocal.Text = Format(18 / Math.Tan((0.5 * Val(txtAngle.Text)) / 360 * 2 * Math.PI), "0") & " " & tr("mm")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Swaps the two eye bitmaps by reference and does nothing unless both exist.
    ''' </summary>
    Private Sub mnuSwap_Click(sender As Object, e As EventArgs) Handles mnuSwap.Click
        Cursor = Cursors.WaitCursor
        If bmInputLeft Is Nothing Or bmInputright Is Nothing Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        'switch images
        Dim bm As Bitmap
        bm = bmInputLeft
        bmInputLeft = bmInputright
        bmInputright = bm

        'update screen
        showImageLeft()
        showImageRight()
        Cursor = Cursors.Default
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'save registry
        defaults.save()
    End Sub

    Private Sub mnuRegister_Click(sender As Object, e As EventArgs) Handles mnuRegister.Click
        frmLicense.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the help page through the shell, and shows any failure with its message and full
    ''' exception text.
    ''' </summary>
    Private Sub mnuHelp_Click(sender As Object, e As EventArgs) Handles mnuHelp.Click
        Try
            System.Diagnostics.Process.Start("http://ellenex.example/stereopano/help.html")
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the window title from the translated program name plus the licence holder or an
    ''' unregistered note, depending on registered.
    ''' </summary>
    Sub showCaption()
        Text = tr("Stereo panorama converter - DORDEREX Software")
        If registered Then
            Text = Text & " - " & tr("Registered to %1", frmLicense.licenseName)
        Else
            Text = Text & " - " & tr("UNREGISTERED")
        End If
    End Sub

    Private Sub lblProgress_Click(sender As Object, e As EventArgs) Handles lblProgress.Click

    End Sub

    Private Sub mnuRotate90Anti_Click(sender As Object, e As EventArgs) Handles mnuRotate90Anti.Click
        If bmInputLeft IsNot Nothing Then
            ' Both eyes are rotated so that they stay aligned. Each is turned as a fresh copy:
            ' libgdiplus fails on a 90° turn of a bitmap that the PictureBox has drawn.
            bmInputLeft = bmInputLeft.Clone()
            ' Rotate270FlipNone turns the image 270° clockwise, which is 90° anticlockwise. Width
            ' and height swap, so showImageLeft resizes the box.
            bmInputLeft.RotateFlip(RotateFlipType.Rotate270FlipNone)
            showImageLeft()
        End If
        If bmInputright IsNot Nothing Then
            bmInputright = bmInputright.Clone()
            bmInputright.RotateFlip(RotateFlipType.Rotate270FlipNone)
            showImageRight()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors each eye in place, without a copy, and refreshes its box.
    ''' </summary>
    Private Sub mnuMirrorLeftRight_Click(sender As Object, e As EventArgs) Handles mnuMirrorLeftRight.Click
        If bmInputLeft IsNot Nothing Then
            bmInputLeft.RotateFlip(RotateFlipType.RotateNoneFlipX)
            showImageLeft()
        End If
        If bmInputright IsNot Nothing Then
            bmInputright.RotateFlip(RotateFlipType.RotateNoneFlipX)
            showImageRight()
        End If
    End Sub
End Class
