' Keeps the program's default paths, export projection and per-projection settings, and stores
' them as an INI-style text file under the user's application-data folder. Save writes every field
' to fixed sections and keys, with each value wrapped in double quotes. Load reads the file line
' by line, strips the quotes and overwrites only the fields whose keys it finds. The field
' initializers stay in effect when the file is missing or a key is absent.
Imports System.IO
Imports VB = Microsoft.VisualBasic

Public Class clsDefaults
    Public openPath As String = ""
    Public savePath As String = ""
    ''' <summary>
    ''' Saved as Facesize under [Cubemap]; a non-numeric stored value leaves it unchanged.
    ''' </summary>
    Public cubemap_Size As Integer = 1536
    Public cubemap_singlefile As Boolean = True
    Public planar_Angle As Single = 100
    Public projection As String = "CUBEMAP"
    Public unchanged_layout As String = "SEPERATE"
    Public sphere_layout As String = "SEPERATE"

    Private Function getPath() As String
        ' Save and load both use this one location, so load reads back the file that save wrote.
        Dim path As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "DORDEREX Software\StereoPano\configuration.ini")
        Return path
    End Function

    Public Sub save()
        Try

            ' CreateDirectory does nothing for a folder that already exists, so repeated saves are
            ' harmless.
            Directory.CreateDirectory(System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "DORDEREX Software"))
            Directory.CreateDirectory(System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "DORDEREX Software\StereoPano"))
            ' CreateText overwrites any earlier file, so each save replaces every stored setting.
            Dim iniFile As StreamWriter = File.CreateText(getPath)
            iniFile.WriteLine("[General]")
            iniFile.WriteLine("DefaultOpenPath = " & Chr(34) & openPath & Chr(34))
            iniFile.WriteLine("DefaultSavePath = " & Chr(34) & savePath & Chr(34))
            iniFile.WriteLine("ExportProjection = " & Chr(34) & projection & Chr(34))
            iniFile.WriteLine("")
            iniFile.WriteLine("[Unchanged]")
            iniFile.WriteLine("Layout = " & Chr(34) & unchanged_layout & Chr(34))
            iniFile.WriteLine("")
            iniFile.WriteLine("[Sphere]")
            iniFile.WriteLine("Layout = " & Chr(34) & sphere_layout & Chr(34))
            iniFile.WriteLine("")
            iniFile.WriteLine("[Cubemap]")
            iniFile.WriteLine("Facesize = " & Chr(34) & cubemap_Size & Chr(34))
            ' Stored as "1" or "0"; load treats only "1" as true.
            iniFile.WriteLine("SingleFile = " & Chr(34) & make01(cubemap_singlefile) & Chr(34))
            iniFile.WriteLine("")
            iniFile.WriteLine("[Planar]")
            ' Written with a decimal point, which Val in load reads in any culture.
            iniFile.WriteLine("PlanarHorizontalAngle = " & Chr(34) & planar_Angle.ToString(Globalization.CultureInfo.InvariantCulture) & Chr(34))
            iniFile.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Function make01(v As Boolean) As String
        If v Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

    Public Sub load()
        Dim sSection As String = ""
        Dim ksetting As String
        Dim sValue As String

        Try
            ' A missing or unreadable file raises here and is swallowed below, so every field
            ' keeps its current value.
            For Each vLine As String In IO.File.ReadAllLines(getPath)
                ksetting = ""
                sValue = ""
                'section?
                If VB.Left(vLine, 1) = "[" Then
                    ' This section name applies to all following lines until the next line that
                    ' starts with a bracket.
                    sSection = Piece(VB.Mid(vLine, 2), "]", 1, 0)
                End If
                If InStr(vLine, "=") > 0 Then
                    ksetting = LCase(Trim(Split(vLine, "=")(0)))
                    ' Splitting into at most two parts keeps any "=" inside the value, such as one
                    ' in a path; quotes are removed wherever they appear.
                    sValue = Replace(Trim(Split(vLine, "=", 2)(1)), Chr(34), "")
                End If

                ' Keys are compared in lower case, so their case in the file does not matter;
                ' these keys match in any section.
                If ksetting = LCase("DefaultOpenPath") Then
                    openPath = sValue
                End If
                If ksetting = LCase("DefaultSavePath") Then
                    savePath = sValue
                End If
                If ksetting = LCase("Facesize") And IsNumeric(sValue) Then
                    ' Val reads the number and CInt rounds it, so "1536.6" gives 1537.
                    cubemap_Size = CInt(Val(sValue))
                End If
                If ksetting = LCase("PlanarHorizontalAngle") And IsNumeric(sValue) Then
                    planar_Angle = CSng(Val(sValue))
                End If

                If ksetting = LCase("ExportProjection") Then
                    projection = sValue
                End If

                ' Layout occurs in more than one section, so the current section decides which
                ' field receives it.
                If LCase(sSection) = "sphere" And ksetting = LCase("Layout") Then
                    sphere_layout = sValue
                End If
                If LCase(sSection) = "unchanged" And ksetting = LCase("Layout") Then
                    unchanged_layout = sValue
                End If
                If LCase(sSection) = "cubemap" And ksetting = LCase("SingleFile") Then
                    cubemap_singlefile = (sValue = "1")
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

End Class
