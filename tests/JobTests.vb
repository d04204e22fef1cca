Imports System.IO
Imports PanoConvertor

''' <summary>
''' One test a job of ../shared/jobs.md, each through the program's own code on its main form, on
''' images that the test makes itself.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Writes the bytes under name into the tests' folder and hands the file to the form's
    ''' dropfile, the same path a drop on the form takes. It returns the full path so that a test
    ''' can hand the same file on again.
    ''' </summary>
    Private Shared Function Open(name As String, bytes As Byte()) As String
        Dim fileName = TestImages.Save(name, bytes)
        ' Clears the right eye first, so a right eye left by an earlier test cannot sit beside the
        ' new image. Job09 relies on this when it expects Nothing in bmInputright after loading a
        ' file with one eye only.
        TestProgram.SetField("bmInputright", Nothing)
        TestProgram.Call("dropfile", fileName)
        Return fileName
    End Function

    ''' <summary>
    ''' Reads the radio button's Checked state through TestProgram.Run, like Pixel does, so the
    ''' control is touched on the thread that owns it.
    ''' </summary>
    Private Shared Function Checked(name As String) As Boolean
        Return TestProgram.Run(Function() CType(TestProgram.Field(name), RadioButton).Checked)
    End Function

    ''' <summary>
    ''' Text is read the same way for any control; the tests use it on txtAngle, lblSize, lblFocal
    ''' and cmbCubeSize.
    ''' </summary>
    Private Shared Function Text(name As String) As String
        Return TestProgram.Run(Function() CType(TestProgram.Field(name), Control).Text)
    End Function

    ''' <summary>
    ''' Returns the form's bitmap field as it stands, with no hop to the UI thread. Callers read
    ''' only its Size or resolution, or compare it by reference with Assert.Same.
    ''' </summary>
    Private Shared Function Eye(name As String) As Bitmap
        Return TestProgram.Field(name)
    End Function

    ''' <summary>
    ''' A pixel of an eye or of the image a box shows, read on the UI thread: GDI+ may not read a
    ''' bitmap while the UI thread paints it.
    ''' </summary>
    Private Shared Function Pixel(name As String, x As Integer, y As Integer) As Color
        Return TestProgram.Run(Function()
                                   Dim shown = TestProgram.Field(name)
                                   ' name may denote a PictureBox or a Bitmap field. For a box the
                                   ' pixel comes from the image it displays; otherwise it comes
                                   ' from the bitmap itself. This lets a test check both what is
                                   ' stored and what is shown.
                                   Return CType(If(TypeOf shown Is PictureBox, shown.Image, shown), Bitmap).GetPixel(x, y)
                               End Function)
    End Function

    Private Shared Function Output() As Bitmap()
        ' bmOutputMain holds the images that the last create made. Index 0 is the first of them,
        ' and CreateOnly's return value tells how many there are.
        Return TestProgram.Field("bmOutputMain")
    End Function

    ''' <summary>Presses Create and answers the save dialog with name in a fresh folder; returns that folder.</summary>
    Private Shared Function Create(name As String) As String
        ' A new GUID-named folder on each call means Files sees only what this Create wrote, and
        ' outputs with the same name from earlier steps never collide.
        Dim folder = Path.Combine(TestProgram.Folder, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        TestProgram.Answer = Path.Combine(folder, name)
        ' The dialog opens on the last save folder; an empty one spares Mono's dialog its
        ' thumbnail thread, which can deadlock with the closing dialog.
        modMain.defaults.savePath = folder
        ' Cleared here so the caller reads exactly the message boxes this conversion raised. Job15
        ' expects none, and Job17 joins them into one string.
        TestProgram.Messages.Clear()
        TestProgram.Call("cmdConvert_Click", Nothing, EventArgs.Empty)
        Return folder
    End Function

    ''' <summary>Runs create without saving; returns the number of images it made.</summary>
    Private Shared Function CreateOnly() As Integer
        TestProgram.Messages.Clear()
        ' The Nothing is wrapped in an array so that exactly one argument reaches create. The
        ' result is taken as the count of images it made.
        Return TestProgram.Call("create", New Object() {Nothing})
    End Function

    Private Shared Function Files(folder As String) As String()
        ' Only bare file names, sorted, so that Assert.Equal against a literal array does not
        ' depend on the order in which the folder is listed.
        Return Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    ''' <summary>
    ''' Mean of R+G+B over every 7th pixel in both directions, so the result lies between 0 and 765.
    ''' For the sizes used here the divisor equals the number of samples: for a 500-pixel side,
    ''' 500\7+1 = 72, matching rows 0, 7, …, 497. A face filled with the test red or blue gives
    ''' about 280, so the thresholds of 150 and 30 separate filled faces from mostly black ones.
    ''' </summary>
    Private Shared Function Brightness(bm As Bitmap) As Double
        Dim sum As Double = 0
        For y = 0 To bm.Height - 1 Step 7
            For x = 0 To bm.Width - 1 Step 7
                Dim c = bm.GetPixel(x, y)
                ' CInt on the first channel makes the addition Integer, so a sum of up to 765 per
                ' pixel cannot overflow a Byte.
                sum += CInt(c.R) + c.G + c.B
            Next
        Next
        Return sum / ((bm.Height \ 7 + 1) * (bm.Width \ 7 + 1))
    End Function

    ''' <summary>Loadcardboard starts xmp.exe from the program's folder, which for the tests is the test host's.</summary>
    Private Shared Sub WithXmp(action As Action)
        ' Each of the three files is copied from the test assembly's folder only where the startup
        ' folder lacks it. Only those copies are deleted afterwards, so files the host already had
        ' are kept.
        Dim copied As New List(Of String)
        For Each name In {"xmp.exe", "MetadataExtractor.dll", "XmpCore.dll"}
            Dim target = Path.Combine(Application.StartupPath, name)
            If Not File.Exists(target) Then
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), target)
                copied.Add(target)
            End If
        Next
        ' Finally removes the copies even when an assertion inside action fails, so later tests
        ' start without them.
        Try
            action()
        Finally
            copied.ForEach(Sub(f) File.Delete(f))
        End Try
    End Sub

    <Fact>
    Sub Job01_StartShowsMainWindowUnregisteredWithDropTexts()
        ' Runs the form's Load as a start would, then expects the title to end in UNREGISTERED.
        TestProgram.Call("frmMain_Load", Nothing, EventArgs.Empty)
        Assert.EndsWith("UNREGISTERED", CStr(TestProgram.Run(Function() TestProgram.Main().Text)))
        For Each box In {"picInputLeft", "picInputRight"}
            Dim size As Size = TestProgram.Run(Function() CType(TestProgram.Field(box), PictureBox).Image.Size)
            ' Two pixels in from the bottom-right corner, the box shows the light-blue background
            ' of its drop picture.
            Assert.Equal(Color.LightBlue.ToArgb(), Pixel(box, size.Width - 2, size.Height - 2).ToArgb())
            ' Samples column 12, rows 8 to 27. The minimum ARGB value differs from LightBlue's
            ' only when some pixel there has a smaller value, as darker drawn text does.
            Assert.NotEqual(Color.LightBlue.ToArgb(), Enumerable.Range(8, 20).Select(Function(y) Pixel(box, 12, y).ToArgb()).Min())
        Next
    End Sub

    ''' <summary>
    ''' Hands a file that is no image to a load method while box shows an image and is due a
    ''' repaint, as under the closed Open dialog: refused, with the drop text back in the box.
    ''' </summary>
    Private Shared Sub OpenBroken(box As String, method As String)
        ' Clears Messages so that Single below sees only this refusal.
        TestProgram.Messages.Clear()
        ' The file has a .jpg name but holds the ASCII text "no image", so it passes on its
        ' extension and fails in decoding.
        Dim broken = TestImages.Save("broken.jpg", System.Text.Encoding.ASCII.GetBytes("no image"))
        TestProgram.Run(Sub()
                            ' Invalidate queues a repaint before the load runs; the load method is
                            ' then invoked by reflection in the same UI-thread call. The repaint
                            ' therefore meets whatever the failed load left in the box.
                            CType(TestProgram.Field(box), PictureBox).Invalidate()
                            GetType(PanoConvertor.frmMain).GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(TestProgram.Main(), {broken})
                        End Sub)
        ' Single also fails when more or fewer than one message was shown.
        Assert.EndsWith("Image not recognised or it is too big", TestProgram.Messages.Single())
        Dim size As Size = TestProgram.Run(Function() CType(TestProgram.Field(box), PictureBox).Image.Size)
        Assert.Equal(Color.LightBlue.ToArgb(), Pixel(box, size.Width - 2, size.Height - 2).ToArgb())
    End Sub

    <Fact>
    Sub Job02_OpenPanorama()
        ' A 2:1 image, 2000 x 1000, is expected to be read as a full sphere of 360 degrees. Its
        ' 2,000,000 pixels show as "2 MP".
        Open("pano2to1.jpg", TestImages.Jpeg(2000, 1000, TestImages.Red, TestImages.Blue))
        Assert.True(Checked("optInputSphere"))
        Assert.Equal("360", Text("txtAngle"))
        Assert.Equal("2000 x 1000 (2 MP)", Text("lblSize"))
        ' Same checks identity: the left box must display the very Bitmap held in bmInputLeft, not
        ' a copy.
        Assert.Same(Eye("bmInputLeft"), TestProgram.Run(Function() CType(TestProgram.Field("picInputLeft"), PictureBox).Image))
        OpenBroken("picInputLeft", "dropfile")
    End Sub

    <Fact>
    Sub Job03_OpenSideBySidePanorama()
        ' A 4:1 image, 800 x 200, is split into two 400 x 200 eyes: the red left half becomes the
        ' left eye and the blue right half the right eye. The file carries 72 dpi, which the left
        ' eye must keep.
        Open("pano4to1.jpg", TestImages.Jpeg(800, 200, TestImages.Red, TestImages.Blue, dpi:=72))
        Assert.Equal(New Size(400, 200), Eye("bmInputLeft").Size)
        Assert.Equal(New Size(400, 200), Eye("bmInputright").Size)
        Assert.True(TestImages.Near(TestImages.Red, Pixel("bmInputLeft", 200, 100)))
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 200, 100)))
        Assert.Equal(72.0F, Eye("bmInputLeft").HorizontalResolution)
        Assert.Equal("360", Text("txtAngle"))
    End Sub

    <Fact>
    Sub Job04_OpenTopBottomPanorama()
        ' A square 400 x 400 image with red over blue is split top and bottom into two 400 x 200
        ' eyes, the top one being the left eye. It still counts as a sphere.
        Open("pano1to1.jpg", TestImages.Jpeg(400, 400, TestImages.Red, TestImages.Blue, topBottom:=True))
        Assert.Equal(New Size(400, 200), Eye("bmInputLeft").Size)
        Assert.True(TestImages.Near(TestImages.Red, Pixel("bmInputLeft", 200, 100)))
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 200, 100)))
        Assert.True(Checked("optInputSphere"))
    End Sub

    <Fact>
    Sub Job05_OpenPlanarPhotoAndTypeAnAngle()
        ' 4:3 at 1600 x 1200 is taken as a planar photo, and the angle box starts at the program's
        ' default planar angle.
        Open("planar.jpg", TestImages.Jpeg(1600, 1200, Color.Yellow, Color.Green))
        Assert.True(Checked("optInputPlanar"))
        Assert.Equal(CStr(modMain.defaults.planar_Angle), Text("txtAngle"))
        ' Typing 90 into the angle box on the UI thread must update lblFocal to "18 mm" and show
        ' it.
        TestProgram.Run(Sub() CType(TestProgram.Field("txtAngle"), TextBox).Text = "90")
        Assert.Equal("18 mm", Text("lblFocal"))
        Assert.True(TestProgram.Run(Function() CType(TestProgram.Field("lblFocal"), Label).Visible))
    End Sub

    <Fact>
    Sub Job06_OpenFishEyePhoto()
        ' With radius 1850 the disc is 3700 wide. That exceeds the 3000-pixel height, so the disc
        ' is cut at top and bottom and leaves 150 black columns at each side.
        Open("fisheye.jpg", TestImages.FishEye(4000, 3000, 1850))
        Assert.True(Checked("optInputFisheye"))

        ' A portrait frame taller than the ring, so that rows above and below it miss the circle.
        Open("fisheye_portrait.jpg", TestImages.FishEye(3800, 4200, 1850))
        ' 3800 x 4200 leaves 250 black rows above and below the disc and 50 black columns beside
        ' it.
        Assert.True(Checked("optInputFisheye"))
    End Sub

    <Fact>
    Sub Job07_OpenMpoAndCreateSideBySide()
        ' An MPO of a red and a blue 400 x 300 frame: the first frame is the left eye. Planar
        ' input, unchanged projection and side-by-side stereo are expected to be preselected.
        Open("camera.mpo", TestImages.Mpo(TestImages.Plain(400, 300, TestImages.Red), TestImages.Plain(400, 300, TestImages.Blue)))
        Assert.True(TestImages.Near(TestImages.Red, Pixel("bmInputLeft", 200, 150)))
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 200, 150)))
        Assert.True(Checked("optInputPlanar") And Checked("optOutputUnchanged") And Checked("optOutputStereoSBS"))
        Dim folder = Create("camera_sbs.jpg")
        ' Side-by-side doubles the width to 800 x 300, with the left eye's middle at x 200 and the
        ' right eye's at x 600.
        Using merged As New Bitmap(Path.Combine(folder, "camera_sbs.jpg"))
            Assert.Equal(New Size(800, 300), merged.Size)
            Assert.True(TestImages.Near(TestImages.Red, merged.GetPixel(200, 150)))
            Assert.True(TestImages.Near(TestImages.Blue, merged.GetPixel(600, 150)))
        End Using
    End Sub

    <Fact>
    Sub Job08_OpenJps()
        ' A .jps of 800 x 300 is split into two 400 x 300 eyes, with the same preselections as an
        ' MPO.
        Open("camera.jps", TestImages.Jpeg(800, 300, TestImages.Red, TestImages.Blue))
        Assert.Equal(New Size(400, 300), Eye("bmInputLeft").Size)
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 200, 150)))
        Assert.True(Checked("optInputPlanar") And Checked("optOutputUnchanged") And Checked("optOutputStereoSBS"))
    End Sub

    ''' <summary>A 600x200 Cardboard strip of a 1200x600 panorama: a red left eye, a blue right eye.</summary>
    Private Shared Function CardboardPhoto() As Byte()
        ' The arguments are crop width 600, full width 1200, crop top 150, full height 600 and
        ' crop height 200. The strip spans half the full width, and Job09 expects an angle of 180.
        Return TestImages.Cardboard(TestImages.Plain(600, 200, TestImages.Red), TestImages.Plain(600, 200, TestImages.Blue), 600, 1200, 150, 600, 200)
    End Function

    <Fact>
    Sub Job09_OpenCardboardPhoto()
        ' Runs inside WithXmp because reading a Cardboard photo starts xmp.exe. The right eye is
        ' blue only if it came from the extended packet.
        WithXmp(Sub()
                    Open("tree.vr.jpg", CardboardPhoto())
                    Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 300, 100)))
                    Assert.Equal("180", Text("txtAngle"))
                    Assert.Equal(50.0F, TestProgram.Field("viewPointY"))

                    TestProgram.Messages.Clear()
                    ' A .vr.jpg with no XMP is reported as "Not a cardboard image". It is then
                    ' kept as a single left eye, with no right eye.
                    Open("plain.vr.jpg", TestImages.Plain(600, 200, Color.Green))
                    Assert.Equal({"Not a cardboard image"}, TestProgram.Messages)
                    Assert.True(TestImages.Near(Color.Green, Pixel("bmInputLeft", 300, 100)))
                    Assert.Null(Eye("bmInputright"))
                End Sub)
    End Sub

    ''' <summary>
    ''' Builds a FileDrop DataObject and a DragEventArgs whose point is 5,5 inside the right box, or
    ''' inside the form itself, in screen coordinates. It then invokes the private frmMain_DragDrop
    ''' on the UI thread, so the drop point decides which eye is filled. A Function is used only so
    ''' that Run has a value to return.
    ''' </summary>
    Private Shared Sub Drop(fileName As String, onRightBox As Boolean)
        TestProgram.Run(Function()
                            Dim form = TestProgram.Main()
                            Dim box As Control = If(onRightBox, TestProgram.Field("picInputRight"), form)
                            Dim point = box.PointToScreen(New Point(5, 5))
                            Dim data As New DataObject(DataFormats.FileDrop, New String() {fileName})
                            Return GetType(PanoConvertor.frmMain).GetMethod("frmMain_DragDrop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                                Invoke(form, {form, New DragEventArgs(data, 0, point.X, point.Y, DragDropEffects.Copy, DragDropEffects.Copy)})
                        End Function)
    End Sub

    <Fact>
    Sub Job10_DropOnRightBox()
        ' Loads the left eye first. The drop on the right box must then fill only the right eye
        ' and leave the red left eye in place.
        Open("left.jpg", TestImages.Plain(400, 300, TestImages.Red))
        Drop(TestImages.Save("right.jpg", TestImages.Plain(400, 300, TestImages.Blue)), True)
        Assert.True(TestImages.Near(TestImages.Red, Pixel("bmInputLeft", 200, 150)))
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 200, 150)))
        ' The right box has its own load method, dropfileRight, with the same refusal.
        OpenBroken("picInputRight", "dropfileRight")

        ' An MPO dropped on the right box replaces both eyes, green left and yellow right, not
        ' just the right one.
        Drop(TestImages.Save("right.mpo", TestImages.Mpo(TestImages.Plain(400, 300, Color.Green), TestImages.Plain(400, 300, Color.Yellow))), True)
        Assert.True(TestImages.Near(Color.Green, Pixel("bmInputLeft", 200, 150)))
        Assert.True(TestImages.Near(Color.Yellow, Pixel("bmInputright", 200, 150)))

        ' A Cardboard photo refills both eyes, the right one from GImage:Data.
        WithXmp(Sub() Drop(TestImages.Save("right.vr.jpg", CardboardPhoto()), True))
        Assert.True(TestImages.Near(TestImages.Red, Pixel("bmInputLeft", 300, 100)))
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 300, 100)))
    End Sub

    <Fact>
    Sub Job11_DropElsewhere()
        ' The drop lands at 5,5 of the form rather than the right box, so it loads like a main
        ' open: 1000 x 500 is 2:1 and is read as a sphere.
        Drop(TestImages.Save("dropped.jpg", TestImages.Plain(1000, 500, Color.Green)), False)
        Assert.True(TestImages.Near(Color.Green, Pixel("bmInputLeft", 500, 250)))
        Assert.True(Checked("optInputSphere"))
    End Sub

    <Fact>
    Sub Job12_CreateUnchanged()
        ' Worked example: "/home/me/tree_left.vr.jpg" reduces to the core name "tree", without the
        ' folder, the _left suffix or the .vr.jpg ending.
        Assert.Equal("tree", TestProgram.Call("getCore", "/home/me/tree_left.vr.jpg"))
        Open("pair.mpo", TestImages.Mpo(TestImages.Plain(400, 300, TestImages.Red), TestImages.Plain(400, 300, TestImages.Blue)))
        ' Separate left and right files: saving as pair.jpg yields pair_left.jpg and
        ' pair_right.jpg.
        TestProgram.Check("optOutputStereoLR")
        Dim folder = Create("pair.jpg")
        Assert.Equal({"pair_left.jpg", "pair_right.jpg"}, Files(folder))
        Using right As New Bitmap(Path.Combine(folder, "pair_right.jpg"))
            Assert.True(TestImages.Near(TestImages.Blue, Pixel("bmInputright", 200, 150)))
        End Using

        ' Top-bottom stacks the eyes into 400 x 600, with the blue right eye in the lower half,
        ' where y 450 lies.
        TestProgram.Check("optOutputStereoTB")
        folder = Create("pair_tb.jpg")
        Using merged As New Bitmap(Path.Combine(folder, "pair_tb.jpg"))
            Assert.Equal(New Size(400, 600), merged.Size)
            Assert.True(TestImages.Near(TestImages.Blue, merged.GetPixel(200, 450)))
        End Using
    End Sub

    <Fact>
    Sub Job13_CreateEquirectangularFromPartialPanorama()
        ' Each eye is a 600 x 200 strip, sky over ground, placed in a 1200 x 600 panorama from row
        ' 150.
        Dim sky = Color.FromArgb(90, 160, 230), ground = Color.FromArgb(60, 140, 40)
        WithXmp(Sub() Open("strip.vr.jpg", TestImages.Cardboard(TestImages.Jpeg(600, 200, sky, ground, topBottom:=True), TestImages.Jpeg(600, 200, sky, ground, topBottom:=True), 600, 1200, 150, 600, 200)))
        TestProgram.Check("optOutputRect")
        TestProgram.Check("optOutputStereoLR")
        Dim folder = Create("strip.jpg")
        Assert.Equal({"strip_left.jpg", "strip_right.jpg"}, Files(folder))
        Using pano As New Bitmap(Path.Combine(folder, "strip_left.jpg"))
            ' The left panorama takes the full 1200 x 600 size. Rows outside the strip are
            ' expected near sky at the top and near ground at the bottom.
            Assert.Equal(New Size(1200, 600), pano.Size)
            Assert.True(TestImages.Near(sky, pano.GetPixel(10, 10)))
            Assert.True(TestImages.Near(ground, pano.GetPixel(10, 590)))
            ' The strip sits at CroppedAreaTopPixels: rows 150 to 349.
            Assert.True(TestImages.Near(sky, pano.GetPixel(600, 152)))
            Assert.True(TestImages.Near(ground, pano.GetPixel(600, 347)))
        End Using

        ' Side by side joins both 1200 x 600 panoramas into one 2400 x 600 image.
        TestProgram.Check("optOutputStereoSBS")
        Assert.Equal(1, CreateOnly())
        Assert.Equal(New Size(2400, 600), Output()(0).Size)
    End Sub

    <Fact>
    Sub Job14_CreateEquirectangularFromFishEye()
        ' The fish-eye disc of radius 1850 becomes a 7400 x 3700 panorama, twice the disc's
        ' diameter wide and the diameter high. Its middle is the orange disc, and column 10 on the
        ' centre row stays pure black.
        Open("fisheye_rect.jpg", TestImages.FishEye(4000, 3000, 1850))
        TestProgram.Check("optOutputRect")
        TestProgram.Check("optOutputStereoLR")
        Assert.Equal(1, CreateOnly())
        Dim pano = Output()(0)
        Assert.Equal(New Size(7400, 3700), pano.Size)
        Assert.True(TestImages.Near(Color.Orange, pano.GetPixel(3700, 1850)))
        Assert.Equal(Color.Black.ToArgb(), pano.GetPixel(10, 1850).ToArgb())
    End Sub

    <Fact>
    Sub Job15_CreateCubemapSingleFile()
        ' Sets the cube size to 1536 on the UI thread before loading. The tests nonetheless expect
        ' faces of a quarter of each eye's width: 2000 gives 500, and 1000 gives 250.
        TestProgram.Run(Sub() CType(TestProgram.Field("cmbCubeSize"), ComboBox).Text = "1536")
        Open("cube.jpg", TestImages.Jpeg(2000, 1000, TestImages.Red, TestImages.Blue))
        TestProgram.Check("optCubeSingle")
        Dim folder = Create("cube.jpg")
        ' Concatenating the messages puts any message box into the failure output beside the file
        ' list.
        Assert.Equal({"cube_cube.jpg"}, Files(folder).Concat(TestProgram.Messages))
        Using strip As New Bitmap(Path.Combine(folder, "cube_cube.jpg"))
            Assert.Equal(New Size(6 * 500, 500), strip.Size)
            Assert.True(Brightness(strip) > 150)
        End Using

        ' 2000 x 500 is split into two 1000 x 500 eyes with 250-pixel faces. A single strip then
        ' holds 12 faces, 6 per eye.
        Open("cube4to1.jpg", TestImages.Jpeg(2000, 500, TestImages.Red, TestImages.Blue))
        Assert.Equal(1, CreateOnly())
        Assert.Equal(New Size(12 * 250, 250), Output()(0).Size)

        ' An 800 x 600 planar photo with a 90-degree angle gives 600-pixel faces, six in one
        ' 3600-wide strip.
        Open("cubeplanar.jpg", TestImages.Jpeg(800, 600, Color.Yellow, Color.Green))
        TestProgram.Run(Sub() CType(TestProgram.Field("txtAngle"), TextBox).Text = "90")
        Assert.Equal(1, CreateOnly())
        Assert.Equal(New Size(6 * 600, 600), Output()(0).Size)
        Assert.True(Brightness(Output()(0)) > 30)
        ' The photo's top edge stays straight on the face it lies on (the strip's last): row 75 at
        ' every column.
        Assert.True(TestImages.Near(Color.Black, Output()(0).GetPixel(5 * 600 + 30, 60)))
        ' On the last face, column 3030 is black at row 60, above the photo's edge at row 75, and
        ' not black at row 90, below it.
        Assert.False(TestImages.Near(Color.Black, Output()(0).GetPixel(5 * 600 + 30, 90)))

        Open("cubefisheye.jpg", TestImages.FishEye(4000, 3000, 1850))
        ' A fish-eye input with a 180-degree angle only has to produce one strip that is not
        ' mostly black.
        TestProgram.Run(Sub() CType(TestProgram.Field("txtAngle"), TextBox).Text = "180")
        Assert.Equal(1, CreateOnly())
        Assert.True(Brightness(Output()(0)) > 30)
    End Sub

    <Fact>
    Sub Job16_CreateCubemapSeparateFiles()
        ' Separate files name each face by a letter: b, d, f, l, r and u, listed here in sorted
        ' order.
        TestProgram.Run(Sub() CType(TestProgram.Field("cmbCubeSize"), ComboBox).Text = "1536")
        Open("faces.jpg", TestImages.Jpeg(1000, 500, TestImages.Red, TestImages.Blue))
        TestProgram.Check("optCubeSep")
        Dim folder = Create("faces.jpg")
        Assert.Equal({"faces_b.jpg", "faces_d.jpg", "faces_f.jpg", "faces_l.jpg", "faces_r.jpg", "faces_u.jpg"}, Files(folder))
        For Each face In Directory.GetFiles(folder)
            Using bm As New Bitmap(face)
                Assert.Equal(New Size(250, 250), bm.Size)
                Assert.True(Brightness(bm) > 150, face)
            End Using
        Next

        ' A 4:1 input with cube output gives 12 files, 6 faces for each of 2 eyes. The second
        ' eye's files carry the _2_ infix.
        Open("faces4to1.jpg", TestImages.Jpeg(1000, 250, TestImages.Red, TestImages.Blue))
        TestProgram.Check("optOutputCube")
        folder = Create("pair.jpg")
        Assert.Equal(12, Files(folder).Length)
        Assert.Contains("pair_2_d.jpg", Files(folder))
        Using bm As New Bitmap(Path.Combine(folder, "pair_2_f.jpg"))
            Assert.True(Brightness(bm) > 150)
        End Using
    End Sub

    <Fact>
    Sub Job17_ChecksThatRefuseAConversion()
        ' Runs setUp on the UI thread, presses Create, and requires that nothing was saved. It
        ' returns the messages joined with "|", so a second message also breaks the equality
        ' check.
        Dim refused = Function(setUp As Action) As String
                          TestProgram.Run(Function()
                                              setUp()
                                              Return Nothing
                                          End Function)
                          Dim folder = Create("refused.jpg")
                          Assert.Empty(Files(folder))
                          Return String.Join("|", TestProgram.Messages)
                      End Function
        Dim form = CType(TestProgram.Main(), PanoConvertor.frmMain)
        ' Writes private fields by reflection, bypassing loading, to make states such as a missing
        ' left eye or eyes of unequal size.
        Dim setField = Sub(name As String, value As Object) GetType(PanoConvertor.frmMain).GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(form, value)
        Dim check = Sub(name As String) CType(TestProgram.Field(name), RadioButton).Checked = True
        Dim planar = TestImages.Save("check.jpg", TestImages.Plain(400, 300, Color.Green))

        ' The steps share state and run in order: each refusal starts from what the previous setUp
        ' left.
        Assert.Equal("Please select an image for the left eye", refused(Sub()
                                                                          setField("bmInputLeft", Nothing)
                                                                          check("optOutputCube")
                                                                      End Sub))
        ' Loads a 400 x 300 planar photo as the left eye, so the checks after this get past the
        ' missing-image refusal.
        TestProgram.Call("dropfile", planar)
        Assert.Equal("Combining planar input and equirectangular output is not supported.", refused(Sub() check("optOutputRect")))
        Assert.Equal("Images have unequal size", refused(Sub()
                                                           ' A 200 x 100 right eye against the 400 x 300 left
                                                           ' eye.
                                                           setField("bmInputright", New Bitmap(200, 100))
                                                           check("optOutputCube")
                                                       End Sub))
        Assert.Equal("This output requires 2 input images", refused(Sub()
                                                                      setField("bmInputright", Nothing)
                                                                      check("optOutputUnchanged")
                                                                      check("optOutputStereoSBS")
                                                                  End Sub))
        ' Cube output refuses 180, since the accepted range here is 0 to 179.
        Assert.Equal("Enter a value for angle between 0 and 179", refused(Sub()
                                                                            check("optOutputCube")
                                                                            form.txtAngle.Text = "180"
                                                                        End Sub))
        Assert.Equal("Enter a value for angle", refused(Sub()
                                                          check("optInputFisheye")
                                                          form.txtAngle.Text = ""
                                                      End Sub))
        Assert.Equal("Cubemaps are only supported for 24 bit images", refused(Sub()
                                                                                ' A Bitmap made with only a width and height has a
                                                                                ' 32-bit ARGB format, so the 24-bit check refuses
                                                                                ' it.
                                                                                setField("bmInputLeft", New Bitmap(400, 200))
                                                                                check("optInputSphere")
                                                                                form.txtAngle.Text = "360"
                                                                            End Sub))
    End Sub

    <Fact>
    Sub Job18_EditSwapMirrorRotate()
        ' The left eye is red on its left half and green on its right half; the right eye is plain
        ' blue.
        Open("edit.mpo", TestImages.Mpo(TestImages.Jpeg(600, 200, TestImages.Red, Color.Green), TestImages.Plain(600, 200, TestImages.Blue)))
        Dim menu = Sub(name As String) TestProgram.Call(name, Nothing, EventArgs.Empty)

        menu("mnuSwap_Click")
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("picInputLeft", 100, 100)))
        Assert.True(TestImages.Near(TestImages.Red, Pixel("picInputRight", 100, 100)))

        ' After the swap the right eye is red and green. Mirroring puts green on its left, where x
        ' 100 lies.
        menu("mnuMirrorLeftRight_Click")
        Assert.True(TestImages.Near(Color.Green, Pixel("picInputRight", 100, 100)))

        ' Both eyes have been shown; a left turn moves the right eye's green left half to the bottom.
        menu("mnuRotate90Anti_Click")
        ' The eyes turn to 200 x 600.
        Assert.Equal(New Size(200, 600), Eye("bmInputLeft").Size)
        Assert.True(TestImages.Near(TestImages.Red, Pixel("picInputRight", 100, 100)))
        Assert.True(TestImages.Near(Color.Green, Pixel("picInputRight", 100, 500)))
        ' A second left turn makes 180 degrees from the start: the mirrored eye's green left half
        ' ends on the right, at x 500.
        menu("mnuRotate90Anti_Click")
        Assert.True(TestImages.Near(Color.Green, Pixel("picInputRight", 500, 100)))
        Assert.True(TestImages.Near(TestImages.Blue, Pixel("picInputLeft", 300, 100)))
    End Sub

    <Fact>
    Sub Job19_SettingsKeptBetweenRuns()
        ' Picks cube size 1024 and separate faces, converts, then runs FormClosing, which writes
        ' these settings to configuration.ini.
        TestProgram.Run(Sub() CType(TestProgram.Field("cmbCubeSize"), ComboBox).Text = "1024")
        Open("settings.jpg", TestImages.Jpeg(1000, 500, TestImages.Red, TestImages.Blue))
        TestProgram.Check("optCubeSep")
        CreateOnly()
        TestProgram.Call("frmMain_FormClosing", Nothing, Nothing)
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DORDEREX Software", "StereoPano", "configuration.ini")
        Assert.Contains("SingleFile = ""0""", File.ReadAllText(ini))

        ' A new start: the defaults as a fresh program has them, then the form's Load.
        modMain.defaults = New clsDefaults
        TestProgram.Run(Sub()
                            CType(TestProgram.Field("optOutputCube"), RadioButton).Checked = False
                            CType(TestProgram.Field("optCubeSingle"), RadioButton).Checked = True
                        End Sub)
        TestProgram.Call("frmMain_Load", Nothing, EventArgs.Empty)
        Assert.True(Checked("optOutputCube"))
        Assert.True(Checked("optCubeSep"))
        Assert.Equal("1024", Text("cmbCubeSize"))
        ' openPath follows the folder the last file was opened from, which is the tests' folder.
        Assert.Equal(TestProgram.Folder, modMain.defaults.openPath)
    End Sub

    <Fact>
    Sub Job20_InfoAndRegistration()
        Dim license = Function() PanoConvertor.My.MyProject.Forms.frmLicense
        ' A conversion first: the dialog must still ask for a name and code afterwards.
        Open("licence.jpg", TestImages.Jpeg(1000, 500, TestImages.Red, TestImages.Blue))
        TestProgram.Check("optOutputCube")
        CreateOnly()
        TestProgram.Messages.Clear()
        ' Help > Info and registration shows the dialog modally; the steps below run inside it.
        Dim form = TestProgram.Main()
        ' BeginInvoke runs the menu handler on the UI thread without waiting, so its modal dialog
        ' can block there while this thread polls every 50 ms until the dialog is visible.
        Dim dialog = form.BeginInvoke(New Action(Sub() GetType(PanoConvertor.frmMain).GetMethod("mnuRegister_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {Nothing, EventArgs.Empty})))
        Do Until TestProgram.Run(Function() license().Visible)
            Threading.Thread.Sleep(50)
        Loop
        Assert.True(TestProgram.Run(Function() license().GroupBox1.Visible And Not license().cmdClose.Visible))
        TestProgram.Run(Sub() license().txtLic0.Focus())
        Assert.Contains("copyrighted", CStr(TestProgram.Run(Function() license().Label5.Text)))
        Assert.Equal("Current version: 1.0.0", TestProgram.Run(Function() license().Label6.Text))

        ' Pasting a dashed code into the first box spreads its three groups over the three boxes.
        TestProgram.Run(Sub() license().txtLic0.Text = "AAAAA-BBBBB-CCCCC")
        Assert.Equal({"AAAAA", "BBBBB", "CCCCC"}, TestProgram.Run(Function() {license().txtLic0.Text, license().txtLic1.Text, license().txtLic2.Text}))
        ' OK with no name gives "Please enter your name". With a name and this code it gives
        ' "Invalid name or code"; both messages are checked in order.
        TestProgram.Run(Sub() license().cmdOK.PerformClick())
        TestProgram.Run(Sub() license().txtName.Text = "A. User")
        TestProgram.Run(Sub() license().cmdOK.PerformClick())
        Assert.Equal({"Please enter your name", "Invalid name or code"}, TestProgram.Messages)

        ' undoregistration needs no code; OK opens for it.
        TestProgram.Run(Sub() license().txtLic0.Text = "")
        TestProgram.Run(Sub() license().txtName.Text = "undoregistration")
        Assert.True(TestProgram.Run(Function() license().cmdOK.Enabled))
        ' Clearing the name and hiding the dialog ends its modal loop. EndInvoke then waits for
        ' the menu handler to return.
        TestProgram.Run(Sub()
                            license().txtName.Text = ""
                            license().Hide()
                        End Sub)
        form.EndInvoke(dialog)
        Assert.False(modMain.registered)
        Assert.EndsWith("UNREGISTERED", CStr(TestProgram.Run(Function() TestProgram.Main().Text)))
    End Sub

    <Fact>
    Sub Job21_HelpAndLinksGoToTheBrowserOrAMessage()
        ' A stand-in browser on PATH notes each page it gets. Mono's shell execute may not hand a
        ' URL on at all; the program then shows the failure in a message.
        Dim bin = Path.Combine(TestProgram.Folder, "bin"), opened = Path.Combine(TestProgram.Folder, "opened.txt")
        ' The script appends its first argument to opened.txt, and chmod makes it executable so it
        ' can be found and run on PATH.
        Directory.CreateDirectory(bin)
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & opened & """" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        ' Prepended so that this bin folder is searched first; Finally restores the old PATH.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            ' Pairs of handler name and the page it should open, hence the step of 2.
            Dim pages = {"mnuHelp_Click", "http://ellenex.example/stereopano/help.html",
                         "linkLicense_LinkClicked", "http://software.example/stereopano/register.html",
                         "linkAdobe_LinkClicked", "http://www.adobe.com/devnet/xmp.html"}
            For i = 0 To pages.Length - 1 Step 2
                TestProgram.Messages.Clear()
                Dim handler = pages(i)
                ' The Help handler belongs to the main form; the two links belong to the license
                ' form and are invoked on its default instance by reflection.
                If i = 0 Then
                    TestProgram.Call(handler, Nothing, EventArgs.Empty)
                Else
                    TestProgram.Run(Sub() GetType(PanoConvertor.frmLicense).GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(PanoConvertor.My.MyProject.Forms.frmLicense, {Nothing, Nothing}))
                End If
                ' Gives the launched script time to append the page before the file is read.
                Threading.Thread.Sleep(500)
                Dim handedOn = File.Exists(opened) AndAlso File.ReadAllLines(opened).Contains(pages(i + 1))
                ' Exactly one outcome must occur: either the page reached the script or one
                ' message was shown. If no page arrived, that message must mention an exception.
                Assert.True(handedOn Xor TestProgram.Messages.Count = 1, handler)
                Assert.True(handedOn OrElse TestProgram.Messages(0).Contains("Exception"), handler)
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
    End Sub
End Class
