''' <summary>
''' Shared defaults and registration flag for the whole program.
''' </summary>
Module modMain

    '
    ' D e f a u l t   v a r i a b l e s
    '
    Public defaults As New clsDefaults            ' Default values
    Public registered As Boolean

    '
    ' Translate string (v; a1..a6:Replace %1..%6 by a1..a6)
    ' \n is replaced by vbCrLf
    '
    Function tr(ByRef v As String, Optional ByRef a1 As String = "", Optional ByRef a2 As String = "", Optional ByRef a3 As String = "", Optional ByRef a4 As String = "", Optional ByRef a5 As String = "", Optional ByRef a6 As String = "") As String

        Dim tmpStr As String

        ' "\n" is converted before the placeholders, so a literal "\n" inside an argument stays as
        ' typed.
        tmpStr = Replace(v, "\n", vbCrLf)
        ' Placeholders are filled in order, so an argument containing "%2".."%6" is itself
        ' replaced by the later arguments.
        If Not IsNothing(a1) Then tmpStr = Replace(tmpStr, "%1", a1)
        If Not IsNothing(a2) Then tmpStr = Replace(tmpStr, "%2", a2)
        If Not IsNothing(a3) Then tmpStr = Replace(tmpStr, "%3", a3)
        If Not IsNothing(a4) Then tmpStr = Replace(tmpStr, "%4", a4)
        If Not IsNothing(a5) Then tmpStr = Replace(tmpStr, "%5", a5)
        If Not IsNothing(a6) Then tmpStr = Replace(tmpStr, "%6", a6)

        tr = tmpStr

    End Function

    ''' <summary>
    ''' Counts pieces as separators plus one: "1,2,3" with "," gives 3.
    ''' </summary>
    Function pieceLen(value As String, sep As String) As Short
        Dim idx As Integer = 1
        pieceLen = 0
        Do While idx > 0
            idx = InStr(idx, value, sep, CompareMethod.Binary)
            pieceLen += 1
            If idx > 0 Then idx = idx + Len(sep)
        Loop
    End Function

    ' in a substring, search for piece p
    ' example: piece("1,2,3",",",2) -> 2
    Function Piece(fullstr As String, substr As String, p1 As Integer, Optional p2 As Integer = 0) As String

        Dim x0 As Integer       ' starting position of current substring
        Dim x1 As Integer       ' ending position of current substring
        Dim sl As Integer       ' length of substring
        Dim x As Integer        ' current token
        Dim c0, c1 As Integer
        Dim l As Integer, ln As Integer

        If p2 = 0 Then p2 = p1
        If p1 < 1 Then p1 = 1

        If p1 > p2 Then
            Piece = ""
            Exit Function
        End If

        ' Initialize variables
        sl = Len(substr)
        ' Defaults for when the requested pieces run past the last separator: a start past the end
        ' yields "", and a missing end takes the rest of the string.
        c0 = Len(fullstr) + 1
        c1 = Len(fullstr)
        x0 = -sl + 1
        x1 = 1
        x = 1 : l = 0 : ln = 0

        ' Trace for ("1,2,3", ",", 2): start is set at position 3 and the end at 3, so the result
        ' is "2". A range p1..p2 keeps its inner separators.
        Do
            If x = p1 Then c0 = x0 + sl
            If x = p2 + 1 Then c1 = x0 - 1 : Exit Do
            x0 = InStr(x1, fullstr, substr)
            If x0 = 0 Then Exit Do
            x1 = x0 + sl
            x = x + 1
        Loop

        Piece = Mid$(fullstr, c0, c1 - c0 + 1)
    End Function

    Sub clearMemory()
        ' A forced, blocking full collection that also compacts.
        GC.Collect(2, GCCollectionMode.Forced, True)
    End Sub


    Sub showException(ex As Exception, caller As String)
        MsgBox(ex.Message, , "SPC: " & caller)
    End Sub

End Module
