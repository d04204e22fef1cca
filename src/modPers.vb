' Scans a photo folder tree for JPEG files that look like circular fish-eye shots and copies each
' match to an output folder. findFisheye2 tests for dark corners and a bright point near the
' middle. findFisheye passes each bitmap to isFishEye, which compares brightness on a circle
' around the image center with a band just outside it, then logs and copies each hit. Each file is
' loaded, tested and disposed in turn, and errors for one file do not stop the scan.
Imports System.IO

Module modPers

    Public Sub findFisheye2()
        Dim photoPath = "Q:\docs\photo"
        Const radius As Integer = 30
        Const threshold As Integer = 240
        Const offside As Integer = 300
        ' Any unreadable file or out-of-range pixel throws and is silently skipped by the Catch,
        ' which only frees the bitmap.
        For Each fileName As String In Directory.GetFiles(photoPath, "img*.jpg", SearchOption.AllDirectories)
            Console.WriteLine(fileName)
            Dim bmp As Bitmap = Nothing
            Try
                bmp = New Bitmap(fileName)
                ' Each of the four points 300 pixels in from a corner must have red, green and
                ' blue all below 30, so the corners must be near black.
                If bmp.GetPixel(offside, offside).R < radius And
                        bmp.GetPixel(offside, offside).G < radius And
                        bmp.GetPixel(offside, offside).B < radius Then
                    If bmp.GetPixel(bmp.Width - offside, offside).R < radius And
                        bmp.GetPixel(bmp.Width - offside, offside).G < radius And
                        bmp.GetPixel(bmp.Width - offside, offside).B < radius Then
                        If bmp.GetPixel(bmp.Width - offside, bmp.Height - offside).R < radius And
                        bmp.GetPixel(bmp.Width - offside, bmp.Height - offside).G < radius And
                        bmp.GetPixel(bmp.Width - offside, bmp.Height - offside).B < radius Then
                            If bmp.GetPixel(offside, bmp.Height - offside).R < radius And
                        bmp.GetPixel(offside, bmp.Height - offside).G < radius And
                        bmp.GetPixel(offside, bmp.Height - offside).B < radius Then
                                ' The summed channels at about half width and one third height
                                ' must exceed 240, so that point is not dark.
                                If bmp.GetPixel(bmp.Width / 2 - 1, bmp.Height / 3 - 1).R + bmp.GetPixel(bmp.Width / 2 - 1, bmp.Height / 3 - 1).G +
                            bmp.GetPixel(bmp.Width / 2, bmp.Height / 3).B > threshold Then
                                    ' If the target name already exists, File.Copy throws, and the
                                    ' Catch below absorbs it.
                                    File.Copy(fileName, "z:\fisheye\" & Path.GetFileName(fileName))
                                End If
                            End If
                        End If
                    End If
                End If
                bmp.Dispose()
                bmp = Nothing
            Catch ex As Exception
                If bmp IsNot Nothing Then bmp.Dispose()
            End Try
            ' A full collection after every file reclaims the freed bitmap, and DoEvents lets
            ' pending window messages run during the long loop.
            GC.Collect(2)
            Application.DoEvents()
        Next
    End Sub

    Public Sub findFisheye()
        Const photoPath = "Q:\docs\photo"
        For Each fileName As String In Directory.GetFiles(photoPath, "dsc*.jpg", SearchOption.AllDirectories)
            Console.WriteLine(fileName)
            Dim bmp As Bitmap = Nothing
            Try
                bmp = New Bitmap(fileName)

                If isFishEye(bmp, 1837) Then

                    ' The list file is opened, appended to and closed for each hit, so names
                    ' already written stay on disk if a later file fails.
                    Dim outfile As Integer = FreeFile()
                    FileOpen(outfile, "z:\fisheye2\list2.txt", OpenMode.Append, OpenAccess.Write)
                    PrintLine(outfile, fileName)
                    FileClose(outfile)
                    ' The target name is the full path with backslashes turned into underscores
                    ' and the text up to the first colon dropped; for example, X:\a\dsc1.jpg
                    ' becomes _a_dsc1.jpg.
                    File.Copy(fileName, "z:\fisheye2\" & Piece(Replace(fileName, "\", "_"), ":", 2))
                End If

                bmp.Dispose()
                bmp = Nothing
            Catch ex As Exception
                If bmp IsNot Nothing Then bmp.Dispose()
            End Try
            GC.Collect(2)
            Application.DoEvents()
        Next
    End Sub

    Public Sub convertAll()
        Dim toFormat = System.Drawing.Imaging.ImageFormat.Jpeg

    End Sub
    ''' <summary>
    ''' For a 4000x3000 image and r 1837, nx is 2000 and 2000+1837+60 is 3897, below 4000, so the
    ''' scan runs; on the middle row it samples the ring at x 163 and 3837 and the outside band at
    ''' 103 and 3897.
    ''' </summary>
    Public Function isFishEye(ByVal b As Bitmap, ByVal r As Single) As Boolean
        Dim radius As Integer = 300
        Const offSet As Integer = 60   ' avoid missing the ring
        Dim yOff As Integer

        Dim ringSum As Integer = 0
        Dim outsideSum As Integer = 0
        Dim ny, nx As Integer

        ny = b.Height / 2  ' assuming the center of the circle is at the center of the photo
        nx = b.Width / 2
        ' A ring that, with the band outside it, does not fit the picture's width is no fish-eye
        ' of radius r.
        If nx + r + offSet >= b.Width Then Return False

        ' Only every other row is sampled.
        For y = 0 To b.Height - 1 Step 2
            yOff = y - ny
            ' Rows above or below the circle do not cross it.
            If Math.Abs(yOff) > r Then Continue For

            ' determine the two x values of where circle circumference and scan line passes
            radius = Math.Sqrt(r * r - yOff * yOff)

            ringSum += (CInt(b.GetPixel(nx - radius, y).R) + b.GetPixel(nx - radius, y).G) + b.GetPixel(nx - radius, y).B
            ringSum += (CInt(b.GetPixel(nx + radius, y).R) + b.GetPixel(nx + radius, y).G) + b.GetPixel(nx + radius, y).B
            outsideSum += (CInt(b.GetPixel(nx - radius - offSet, y).R) + b.GetPixel(nx - radius - offSet, y).G) + b.GetPixel(nx - radius - offSet, y).B
            outsideSum += (CInt(b.GetPixel(nx + radius + offSet, y).R) + b.GetPixel(nx + radius + offSet, y).G) + b.GetPixel(nx + radius + offSet, y).B


        Next
        ' The image counts as fish-eye only when the ring is more than twice as bright in total as
        ' the band 60 pixels outside it.
        If ringSum > 2 * outsideSum Then
            isFishEye = True
        Else
            isFishEye = False
        End If


    End Function

End Module
