''' <summary>
''' Stand-in for the author's xmp helper, which is not in the repository: prints the XMP of the
''' image named on the command line, the standard packet and the extended one joined from its APP1
''' chunks, one property a line in the form Prefix:Name = "value". MetadataExtractor does the
''' reading.
''' </summary>
Module xmp

    Sub Main(args As String())
        For Each xmpDirectory As XmpDirectory In ImageMetadataReader.ReadMetadata(args(0)).OfType(Of XmpDirectory)()
            For Each xmpProperty In xmpDirectory.GetXmpProperties()
                Console.WriteLine(xmpProperty.Key & " = """ & xmpProperty.Value & """")
            Next
        Next
    End Sub

End Module
