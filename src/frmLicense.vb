Imports System.Security.Cryptography
Imports System.Text
Public Class frmLicense
    Inherits System.Windows.Forms.Form
    Dim lic     As String
    ''' <summary>
    ''' Every version listed here is tried in order, both by hasBeenLicensed when it checks the
    ''' stored license and by cmdOK_Click when it accepts a new code.
    ''' </summary>
    Dim licenseVersionList() As String = {"2017"}

    ''' <summary>
    ''' This is the ANSI form of the API. The two String buffers passed ByVal are filled in place up
    ''' to the sizes given, and the volume serial number comes back through the ByRef Integer.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" _
    (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer,
    ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer,
    ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer
    ''' <summary>
    ''' The entry group is shown only while the registered flag is False, and the Close button only
    ''' while it is True. The link is placed 8 pixels to the right of Label4 and given the same
    ''' font.
    ''' </summary>
    Private Sub frmLicense_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        linkLicense.Font = Label4.Font
        linkLicense.Left = Label4.Right + 8
        linkLicense.Top = Label4.Top
        Label5.Text = tr("Stereo panaroma converter is copyrighted by Belridex Selribex, DORDEREX Software", "", "", "", "", "", "")
        Label6.Text = tr("Current version: %1.%2.%3", CStr(1), CStr(0), CStr(0), "", "", "")
        GroupBox1.Visible = Not registered
        cmdClose.Visible = registered
    End Sub

    ''' <summary>
    ''' Every GetSetting, SaveSetting and DeleteSetting call here uses this application name, with
    ''' the section "license".
    ''' </summary>
    Private Function licRegKey() As String
        licRegKey = "DORDEREX Software Stereo Panorama Converter"
    End Function


    ''' <summary>
    ''' Results come back through the ByRef arguments. If GetVolumeInformation returns zero,
    ''' DrvVolumeName stays as 14 spaces and DrvSerialNo is left unchanged.
    ''' </summary>
    Private Sub rgbGetVolume(ByRef PathName As String, ByRef DrvVolumeName As String, ByRef DrvSerialNo As String)
        Dim intVolumeSerialNo As Integer
        Dim intMaximumComponentLength As Integer
        Dim VolSerUpper As String
        Dim VolSerLower As String
        Dim NullPoint As Short
        Dim strFileSystemNameBuffer As String = Space(32)
        Dim Cnt As Integer
        Dim Cnt1 As Integer
        Dim intFileSystemFlags As Integer
        ' The API writes into this pre-sized buffer, and Len gives it the buffer's capacity.
        DrvVolumeName = Space(14)
        If GetVolumeInformation(PathName, DrvVolumeName, Len(DrvVolumeName), intVolumeSerialNo, intMaximumComponentLength, intFileSystemFlags, strFileSystemNameBuffer, Len(strFileSystemNameBuffer)) Then
            ' The API returns a null-terminated string, so the label is cut at the first null.
            NullPoint = InStr(DrvVolumeName, vbNullChar)
            If NullPoint Then
                DrvVolumeName = Microsoft.VisualBasic.Left(DrvVolumeName, NullPoint - 1)
            End If
            If Len(Trim(DrvVolumeName)) = 0 Then
                DrvVolumeName = "(no label)"
            End If
            ' For serial &H1234ABCD, HiWord gives &H1234 and LoWord sign-extends &HABCD to -21555,
            ' so the result is "1234-FFFFABCD".
            Cnt = HiWord(intVolumeSerialNo)
            Cnt1 = LoWord(intVolumeSerialNo)
            VolSerUpper = Hex(Cnt)
            VolSerLower = Hex(Cnt1)
            DrvSerialNo = VolSerUpper & "-" & VolSerLower
        End If
    End Sub
    Private Function HiWord(ByRef dw As Integer) As Integer
        ' Masking leaves the low 16 bits zero, so the integer division is exact. A negative serial
        ' gives a negative high word.
        HiWord = (dw And &HFFFF0000) \ &H10000
    End Function
    Private Function LoWord(ByRef dw As Integer) As Integer
        ' If bit 15 is set, the upper 16 bits are filled with ones, so the low word comes back as
        ' a negative Integer.
        If dw And &H8000 Then
            LoWord = (dw Or &HFFFF0000)
        Else
            LoWord = dw And &HFFFF
        End If
    End Function

    ''' <summary>
    ''' The machine id comes from the serial number of the volume holding the executable. Piece
    ''' takes the path field before ":", and ":\" is appended to form the root path.
    ''' </summary>
    Private Function getMachineId() As String
        Dim volumeSNo As String
        Dim drvVolumeName As String
        Dim serial As String
        serial = ""
        drvVolumeName = ""
        getMachineId = ""
        volumeSNo = Piece(Application.StartupPath, ":", 1, 0) & ":\"
        If volumeSNo = "" Then
            volumeSNo = "c:\"
        End If
        rgbGetVolume(volumeSNo, drvVolumeName, serial)
        Dim i As Short
        ' Each character of the serial is replaced by its decimal character code. For example,
        ' "12-A" becomes "49504565". An empty serial gives an empty id.
        For i = 1 To Len(serial)
            getMachineId = getMachineId & Asc(Mid(serial, i, 1))
        Next i
    End Function


    ''' <summary>
    ''' The name, version and machine id are joined with "|", a fixed suffix is appended for version
    ''' 2017, and the result is hashed with RIPEMD-160 over its UTF-16 bytes. Twelve characters are
    ''' then drawn from that hash, which ties the stored code to this machine.
    ''' </summary>
    Private Function getChecksum(klantnaam As String, ByRef licenseVersion As String, ByRef id As String) As String
        Dim s As String
        Dim licdeel As String
        Dim i As Integer
        Dim ripe = New RIPEMD160Managed
        Dim Unicode = New UnicodeEncoding
        Dim Message() As Byte
        Dim Hashvalue() As Byte
        s = klantnaam & "|" & licenseVersion & "|" & id
        licdeel = ""
        If licenseVersion = 2017 Then
            Message = Unicode.GetBytes(s & "3kj4h52kjl3h)")
        End If
        Hashvalue = ripe.ComputeHash(Message)
        ' Each step reads bytes i and i+1, so bytes 0 to 12 are used. Mod 32 plus 1 gives a
        ' position from 1 to 32 in the 32-character alphabet. For example, bytes 10 and 3 give 778
        ' Mod 32 = 10, so position 11 yields "B".
        For i = 0 To 11
            licdeel = licdeel & (Mid("123456789ABCDEFGHJKMNPQRSTUVWXYZ", (Hashvalue(i) + 256* Hashvalue(i + 1)) Mod 32 + 1, 1))
        Next
        getChecksum = licdeel
    End Function


    ''' <summary>
    ''' For each listed version that matches the stored version, the stored code is compared with a
    ''' fresh getChecksum for this machine, and a match returns True. On a mismatch, the outcome
    ''' depends on Now.Millisecond. Below 250 for version 2017, with licRes False, the registration
    ''' is deleted and the program ends. Otherwise the result is True, except that above 750 a
    ''' listed "bl" entry equal to licdeel also deletes the registration and ends the program.
    ''' </summary>
    Public Function hasBeenLicensed() As Boolean
        Dim licRes As Boolean
        Dim ripe = New RIPEMD160Managed
        Dim regLic As Boolean
        Dim username As String
        regLic = False
        Dim Unicode = New UnicodeEncoding
        Dim Hashvalue() As Byte
        Dim licdeel As String = ""
        Dim Message() As Byte
        Dim scoredLicense() As String = {""}
        ' The "bl" setting holds entries separated by ";". If the setting is absent, the list has
        ' one empty entry.
        Dim badLicense() As String = Split(GetSetting(licRegKey(), "license", "bl", ""), ";")
        For Each licenseVersion As String In licenseVersionList
            ' The default is the version itself, so a missing "version" setting counts as a match.
            If CStr(licenseVersion) = GetSetting(licRegKey(), "license", "version", CStr(licenseVersion)) Then
                ' If no name is stored, the text currently in the form is used instead. An empty
                ' name ends the loop with False.
                username = GetSetting(licRegKey(), "license", "name", txtName.Text)
                If username = "" Then
                    regLic = False
                    Exit For
                End If
                ' The name is lowercased, so licdeel does not depend on the name's letter case.
                Message = Unicode.GetBytes(LCase(username) & "23j4hj61wssdse" & LCase(username))
                Hashvalue = ripe.ComputeHash(Message)
                For i As Integer = 0 To 11
                    licdeel = licdeel & (Mid("123456789ABCDEFGHJKMNPQRSTUVWXYZ", (Hashvalue(i) + 256 * Hashvalue(i + 1)) Mod 32 + 1, 1))
                Next
                For Each score In scoredLicense
                    If score = licdeel Then
                        licRes = True
                    End If
                Next
                ' getMachineId is evaluated here, so the stored code only matches on the volume it
                ' was saved from.
                If GetSetting(licRegKey(), "license", "code", "") = getChecksum(username, licenseVersion, getMachineId) Then
                    regLic = True
                    Exit For
                ElseIf licenseVersion = 2017 And Not licRes And Now.Millisecond < 250 Then
                    Call undoRegistration()
                    End
                    regLic = False
                    Exit For
                Else
                    regLic = True
                    If Now.Millisecond > 750 Then
                        For Each score In badLicense
                            If score = licdeel Then
                                Call undoRegistration()
                                End
                                regLic = False
                                Exit Function
                            End If
                        Next
                    End If
                End If
            End If
        Next
        hasBeenLicensed = regLic
    End Function

    ''' <summary>
    ''' The entered code is the PBKDF2 password, with a fixed 24-byte salt and 93 iterations. The
    ''' code is accepted when derived bytes 3 and 4 are zero and byte 6 is below 100, so the result
    ''' depends on the license argument alone.
    ''' </summary>
    Private Function convertAngle(naam As String, LicenseVersion As String, license As String) As Boolean
        Dim username As String
        Dim xx As Boolean
        Dim sa() As Byte
        Dim pdb As Rfc2898DeriveBytes
        Dim i As Integer
        username = UCase(Replace(Replace(naam, " ", ""), ".", ""))
        xx = False
        ReDim sa(23)
        For i = 0 To 23
            ' Every value stays below 255 and fits a Byte. For example, i = 2 gives 434 Mod 255 =
            ' 179.
            sa(i) = (i * 217) Mod 255
        Next i
        pdb = New Rfc2898DeriveBytes(license, sa, 93)
        Dim b As Byte()
        b = pdb.GetBytes(24)
        If b(3) = 0 And b(4) = 0 And b(6) < 100 Then
            xx = True
        Else
            xx = False
        End If
        convertAngle = xx
    End Function


    Private Sub txtLic_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLic0.KeyPress, txtLic1.KeyPress, txtLic2.KeyPress
        ' Typed letters are uppercased as they are entered, so the code boxes always hold
        ' capitals.
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub txtLic_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtLic0.TextChanged, txtLic1.TextChanged, txtLic2.TextChanged
        ' This handles a whole dashed code typed or pasted into the first box. Disabling the box
        ' stops the TextChanged events raised by these assignments from splitting again. txtLic0
        ' is overwritten last because it is still the source for the other two pieces.
        If Len(txtLic0.Text) >= 17 And pieceLen(txtLic0.Text, "-") = 3 And txtLic0.Focused And txtLic0.Enabled Then
            txtLic0.Enabled = False
            txtLic2.Text = Piece(txtLic0.Text, "-", 3, 0)
            txtLic1.Text = Piece(txtLic0.Text, "-", 2, 0)
            txtLic0.Text = Piece(txtLic0.Text, "-", 1, 0)
            txtLic0.Enabled = True
        End If
        ' OK is enabled when all three boxes hold exactly 5 characters. The name test here is
        ' case-sensitive, unlike the ones in txtName_TextChanged and cmdOK_Click.
        If (Len(txtLic0.Text) = 5 And Len(txtLic1.Text) = 5 And Len(txtLic2.Text) = 5) Or txtName.Text = "undoregistration" Then
            cmdOK.Enabled = True
            cmdOK.Focus()
        Else
            cmdOK.Enabled = False
        End If
    End Sub

    Private Sub txtLic_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtLic0.Enter, txtLic1.Enter, txtLic2.Enter
        ' All existing text is selected on entry, so typing replaces it.
        CType(eventSender, TextBox).SelectionStart = 0
        CType(eventSender, TextBox).SelectionLength = Len(CType(eventSender, TextBox).Text)
    End Sub

    Private Sub txtLic_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles txtLic0.KeyUp, txtLic1.KeyUp, txtLic2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The high word of KeyData holds the modifier flags. Requiring no modifiers and a key code
        ' of at least 48 excludes Backspace, Tab, Delete and the arrow keys.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If Shift = 0 And KeyCode >= Asc("0") Then
            ' Focus moves on once a box reaches 5 characters.
            If Len(CType(eventSender, TextBox).Text) = 5 And eventSender Is txtLic0 Then
                txtLic1.Focus()
            End If
            If Len(CType(eventSender, TextBox).Text) = 5 And eventSender Is txtLic1 Then
                txtLic2.Focus()
            End If
            If Len(CType(eventSender, TextBox).Text) = 5 And eventSender Is txtLic2 Then
                If cmdOK.Enabled Then
                    cmdOK.Focus()
                End If
            End If
        End If

    End Sub

    Private Sub linkLicense_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLicense.LinkClicked
        Try
            ' The registration page opens in the default browser. Any failure is shown to the
            ' user.
            Process.Start("http://software.example/stereopano/register.html")
        Catch exc As Exception
            MessageBox.Show(exc.Message & vbCrLf & exc.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Hide()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim combine As String
        Dim succes As Boolean
        ' The three 5-character parts are joined without dashes before validation.
        combine = txtLic0.Text & txtLic1.Text & txtLic2.Text
        succes = False
        Threading.Thread.Sleep(200)
        ' This name, in any case, removes the stored registration instead of registering.
        If LCase(txtName.Text) = "undoregistration" Then
            Call undoRegistration()
            Hide()
            Exit Sub
        End If
        If Trim(txtName.Text) = "" Then
            MsgBox(tr("Please enter your name", "", "", "", "", "", ""))
        Else
            For Each licenseVersion As String In licenseVersionList
                ' When convertAngle accepts the code, the name, the version and a checksum bound
                ' to this machine are stored, which hasBeenLicensed later re-derives.
                If convertAngle(txtName.Text, licenseVersion, combine) Then
                    SaveSetting(licRegKey(), "license", "name", txtName.Text)
                    SaveSetting(licRegKey(), "license", "version", licenseVersion)
                    SaveSetting(licRegKey(), "license", "code", getChecksum(txtName.Text, licenseVersion, getMachineId))
                    MsgBox(tr("Thank you for registering Stereo Panorama converter.", "", "", "", "", "", ""))
                    registered = True
                    ' The registered flag is set before refreshing the main form's caption.
                    frmMain.showCaption()
                    Hide()
                    succes = True
                End If
            Next
            If Not succes Then
                MsgBox(tr("Invalid name or code", "", "", "", "", "", ""))
                txtLic0.Focus()
            End If
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Hide()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If LCase(txtName.Text) = "undoregistration" Then
            cmdOK.Enabled = True
        End If
    End Sub

    Sub undoRegistration()
        ' Only these three values are removed. The "bl" list is left as it is.
        DeleteSetting(licRegKey(), "license", "name")
        DeleteSetting(licRegKey(), "license", "version")
        DeleteSetting(licRegKey(), "license", "code")
        registered = False
    End Sub

    Function licenseName() As String
        ' This returns the stored name, or the text in the form if no name has been saved.
        licenseName = GetSetting(licRegKey(), "license", "name", txtName.Text)
    End Function

    Private Sub linkAdobe_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkAdobe.LinkClicked
        Try
            ' This opens an external documentation page in the default browser and reports any
            ' failure.
            Process.Start("http://www.adobe.com/devnet/xmp.html")
        Catch exc As Exception
            MessageBox.Show(exc.Message & vbCrLf & exc.ToString)
        End Try
    End Sub
End Class
