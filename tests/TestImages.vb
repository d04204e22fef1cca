Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

''' <summary>
''' Small images that the tests make themselves: JPEGs as Mono writes them (JFIF density with no
''' unit, read back as 0 dpi), optionally with a resolution; MPO and Cardboard files put together
''' as cameras write them.
''' </summary>
Friend Module TestImages
    Friend ReadOnly Red As Color = Color.FromArgb(220, 30, 30)
    Friend ReadOnly Blue As Color = Color.FromArgb(30, 30, 220)

    ''' <summary>
    ''' A 24-bit JPEG whose left half is one colour and right half another (or top and bottom half).
    ''' </summary>
    Friend Function Jpeg(width As Integer, height As Integer, first As Color, second As Color, Optional dpi As Integer = 0, Optional topBottom As Boolean = False) As Byte()
        Using bm As New Bitmap(width, height, PixelFormat.Format24bppRgb), g = Graphics.FromImage(bm), stream As New MemoryStream
            g.Clear(first)
            If topBottom Then
                g.FillRectangle(New SolidBrush(second), 0, height \ 2, width, height - height \ 2)
            Else
                g.FillRectangle(New SolidBrush(second), width \ 2, 0, width - width \ 2, height)
            End If
            bm.Save(stream, ImageFormat.Jpeg)
            Dim bytes = stream.ToArray()
            If dpi > 0 Then
                bytes(13) = 1
                bytes(14) = 0 : bytes(15) = dpi
                bytes(16) = 0 : bytes(17) = dpi
            End If
            Return bytes
        End Using
    End Function

    Friend Function Plain(width As Integer, height As Integer, colour As Color) As Byte()
        Return Jpeg(width, height, colour, colour)
    End Function

    ''' <summary>A JPEG of a bright disc of the given radius in the middle of a black frame.</summary>
    Friend Function FishEye(width As Integer, height As Integer, radius As Integer) As Byte()
        Using bm As New Bitmap(width, height, PixelFormat.Format24bppRgb), g = Graphics.FromImage(bm), stream As New MemoryStream
            g.Clear(Color.Black)
            g.FillEllipse(Brushes.Orange, width \ 2 - radius, height \ 2 - radius, 2 * radius, 2 * radius)
            bm.Save(stream, ImageFormat.Jpeg)
            Return stream.ToArray()
        End Using
    End Function

    Friend Function Save(name As String, bytes As Byte()) As String
        Dim fileName = Path.Combine(TestProgram.Folder, name)
        File.WriteAllBytes(fileName, bytes)
        Return fileName
    End Function

    ''' <summary>Two JPEGs back to back, each opening with an Exif APP1 segment and no JFIF.</summary>
    Friend Function Mpo(left As Byte(), right As Byte()) As Byte()
        Return ExifJpeg(left).Concat(ExifJpeg(right)).ToArray()
    End Function

    Private Function ExifJpeg(jfif As Byte()) As Byte()
        Dim exif As Byte() = {&HFF, &HE1, 0, 22, &H45, &H78, &H69, &H66, 0, 0, &H49, &H49, &H2A, 0, 8, 0, 0, 0, 0, 0, 0, 0, 0, 0}
        Dim app0Length = jfif(4) * 256 + jfif(5)
        Return jfif.Take(2).Concat(exif).Concat(jfif.Skip(4 + app0Length)).ToArray()
    End Function

    ''' <summary>
    ''' A Cardboard camera photo: the left eye with a standard XMP packet (the GPano crop and
    ''' xmpNote:HasExtendedXMP) and an extended packet, in APP1 chunks, whose GImage:Data holds the
    ''' right eye.
    ''' </summary>
    Friend Function Cardboard(left As Byte(), right As Byte(), cropWidth As Integer, fullWidth As Integer, cropTop As Integer, fullHeight As Integer, cropHeight As Integer) As Byte()
        Const Rdf = "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#""><rdf:Description rdf:about="""" {0}/></rdf:RDF></x:xmpmeta>"
        Dim extended = Encoding.UTF8.GetBytes(String.Format(Rdf, "xmlns:GImage=""http://ns.google.com/photos/1.0/image/"" GImage:Mime=""image/jpeg"" GImage:Data=""" & Convert.ToBase64String(right) & """"))
        Dim guid = BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(extended)).Replace("-", "")
        Dim standard = String.Format(Rdf, String.Format("xmlns:GPano=""http://ns.google.com/photos/1.0/panorama/"" xmlns:xmpNote=""http://ns.adobe.com/xmp/note/"" GPano:CroppedAreaImageWidthPixels=""{0}"" GPano:FullPanoWidthPixels=""{1}"" GPano:CroppedAreaTopPixels=""{2}"" GPano:FullPanoHeightPixels=""{3}"" GPano:CroppedAreaImageHeightPixels=""{4}"" xmpNote:HasExtendedXMP=""{5}""", cropWidth, fullWidth, cropTop, fullHeight, cropHeight, guid))
        Dim segments As New List(Of Byte)(App1(Encoding.ASCII.GetBytes("http://ns.adobe.com/xap/1.0/" & vbNullChar & standard)))
        For offset = 0 To extended.Length - 1 Step 60000
            Dim header = Encoding.ASCII.GetBytes("http://ns.adobe.com/xmp/extension/" & vbNullChar & guid).Concat(BigEndian(extended.Length)).Concat(BigEndian(offset))
            segments.AddRange(App1(header.Concat(extended.Skip(offset).Take(60000)).ToArray()))
        Next
        Return left.Take(2).Concat(segments).Concat(left.Skip(2)).ToArray()
    End Function

    Private Function App1(payload As Byte()) As Byte()
        Return New Byte() {&HFF, &HE1, (payload.Length + 2) >> 8, (payload.Length + 2) And &HFF}.Concat(payload).ToArray()
    End Function

    Private Function BigEndian(value As Integer) As Byte()
        Return BitConverter.GetBytes(value).Reverse().ToArray()
    End Function

    ''' <summary>True when two colours differ by at most 40 in each channel (JPEG loses a little).</summary>
    Friend Function Near(expected As Color, actual As Color) As Boolean
        Return Math.Abs(CInt(expected.R) - actual.R) <= 40 AndAlso Math.Abs(CInt(expected.G) - actual.G) <= 40 AndAlso Math.Abs(CInt(expected.B) - actual.B) <= 40
    End Function
End Module
