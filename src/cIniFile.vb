''' <summary>
''' Reads an INI file into an in-memory list of sections and writes single key values back to it
''' while keeping comments, blank lines and unparsed lines. Init parses the file into secData blocks
''' that hold itemData lines, and the Get functions search that list without case sensitivity. Each
''' Put call has setBuf rebuild the whole file as text from the list with one value replaced or
''' added. The call then overwrites FullPath and runs Init again, so the list always reflects what
''' was last written.
''' </summary>
Public Class cIniFile
    ' 비고 : INI 파일을 읽거나 쓴다.
    Public FullPath As String
    Private fileTime As DateTime
    ''' <summary>
    ''' Keeps the file order. The first block may have an empty sectionName; it holds the lines that
    ''' come before the first header.
    ''' </summary>
    Private SectionList As List(Of secData)
    Public Class secData
        Public sectionName As String
        ''' <summary>
        ''' Holds everything from the closing "]" to the end of the header line, so "[" &amp;
        ''' sectionName &amp; sectionComment rebuilds the original header.
        ''' </summary>
        Public sectionComment As String
        Public itemList As List(Of itemData)
    End Class
    Public Class itemData
        ''' <summary>
        ''' vbCr marks a blank line and "" marks a raw line kept verbatim in opComment; any other
        ''' value is a parsed key.
        ''' </summary>
        Public keyword As String
        Public operand As String
        ''' <summary>
        ''' For a key line this is the whitespace and ";" comment after the value; for a raw line it
        ''' is the whole text.
        ''' </summary>
        Public opComment As String
    End Class

    Public Sub New()
        Init("")
    End Sub
    Public Sub New(ByVal pInFileName As String)
        Init(pInFileName)
    End Sub

    ''' <summary>
    ''' Also runs after every write to reload the list, so it must clear SectionList before it
    ''' parses.
    ''' </summary>
    Private Sub Init(Optional ByVal pInFileName As String = "")
        SectionList = New List(Of secData)
        If pInFileName = "" Then
            Return
        End If

        Dim sList As New secData
        sList.sectionName = ""
        sList.sectionComment = ""
        sList.itemList = New List(Of itemData)

        Dim inBuf As String()
        ' FullPath is set before the read, so a write creates a file that could not be read. On
        ' failure SectionList stays empty, so lookups return "" or 0.
        FullPath = pInFileName
        Try
            inBuf = IO.File.ReadAllLines(pInFileName, System.Text.Encoding.Default)
        Catch ex As Exception
            MsgBox("Ini File Open Error - " & ex.Message, MsgBoxStyle.Critical)
            Return
        End Try

        For i As Integer = 0 To UBound(inBuf)
            Dim aStr As String = inBuf(i)

            ' Blank lines are kept only inside a named section; blank lines before the first
            ' header are dropped.
            If aStr.Length = 0 Then
                If sList.sectionName <> "" Then
                    Dim iFile As New itemData
                    iFile.keyword = vbCr
                    iFile.operand = ""
                    iFile.opComment = ""
                    sList.itemList.Add(iFile)
                End If
                Continue For
            End If

            ' Every path ends with Exit For, so in practice only j = 1 runs. A header is therefore
            ' recognised only when "[" is in the first column.
            For j As Integer = 1 To aStr.Length
                ' Comment 제거
                Dim eqPos As Integer = InStr(aStr, "=")

                ' A line is a key only inside a named section and only when "=" is not the first
                ' character. Other lines fall through to the raw-line branch.
                If sList.sectionName <> "" AndAlso eqPos > 1 Then
                    Dim k As Integer
                    For k = 1 To eqPos
                        If Mid(aStr, k, 1) <> " " And Mid(aStr, k, 1) <> vbTab Then Exit For
                    Next
                    If k = eqPos Then Continue For

                    Dim itm As New itemData
                    itm.keyword = Mid(aStr, k, eqPos - k).TrimEnd(" "c, ControlChars.Tab)
                    itm.opComment = Mid(aStr, eqPos + 1)
                    itm.operand = ""

                    For k = 1 To itm.opComment.Length
                        If Mid(itm.opComment, k, 1) = ";" Then Exit For

                        itm.operand = itm.operand & Mid(itm.opComment, k, 1)
                    Next
                    itm.operand = Trim(itm.operand)

                    ' Example: "Port = 8080 ; main" gives keyword "Port", operand "8080" and,
                    ' after this loop, opComment " ; main". It is written back as "Port=8080 ;
                    ' main".
                    For m As Integer = k - 1 To 1 Step -1
                        If Mid(itm.opComment, m, 1) <> " " And Mid(itm.opComment, m, 1) <> vbTab Then
                            itm.opComment = Mid(itm.opComment, m + 1)
                            Exit For
                        End If
                    Next
                    sList.itemList.Add(itm)
                    Exit For
                End If

                If Mid(aStr, j, 1) = "[" Then
                    Dim secName As String = ""
                    Dim l As Integer
                    For l = j + 1 To aStr.Length
                        If Mid(aStr, l, 1) = "]" Then Exit For
                        secName = secName & Mid(aStr, l, 1)
                    Next
                    ' A header with no "]" gets an empty name and is skipped, so that line is
                    ' lost.
                    If l > aStr.Length Then secName = ""

                    If secName <> "" Then
                        ' A section that has no items yet is renamed rather than stored, so an
                        ' empty header is lost when the next header follows.
                        If sList.itemList.Count <> 0 Then
                            SectionList.Add(sList)
                            sList = New secData
                            sList.itemList = New List(Of itemData)
                        End If
                        sList.sectionName = secName
                        sList.sectionComment = Mid(aStr, l)
                    End If
                Else
                    ' Any line that is not a header or a key, including "a=b" before the first
                    ' header, is kept whole so that setBuf can reproduce it.
                    Dim iFile As New itemData
                    If aStr.Length = 0 Then
                        iFile.keyword = vbCr
                    Else
                        iFile.keyword = ""
                    End If
                    iFile.operand = ""
                    iFile.opComment = aStr
                    sList.itemList.Add(iFile)
                End If
                Exit For
            Next j
        Next i

        ' A final section that has only a header is not added.
        If sList.itemList.Count > 0 Then
            SectionList.Add(sList)
        End If
    End Sub

    ''' <summary>
    ''' Section and key names match without regard to case, and the first match wins. A missing
    ''' section or key returns "".
    ''' </summary>
    Public Function GetString(ByVal pSectionName As String, ByVal pKeyWord As String) As String
        For Each secFile In SectionList
            If pSectionName.ToUpper = secFile.sectionName.ToUpper Then
                For Each itm In secFile.itemList
                    If pKeyWord.ToUpper = itm.keyword.ToUpper Then
                        Return itm.operand
                    End If
                Next
            End If
        Next
        Return ""
    End Function
    Public Function GetInt(ByVal pSectionName As String, ByVal pKeyWord As String) As Integer
        For Each secFile In SectionList
            If pSectionName.ToUpper = secFile.sectionName.ToUpper Then
                For Each itm In secFile.itemList
                    If pKeyWord.ToUpper = itm.keyword.ToUpper Then
                        Return ToInt(itm.operand)
                    End If
                Next
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Rebuilds the full file text, overwrites FullPath and parses it again. If FullPath is not
    ''' set, the write fails and only a message box appears.
    ''' </summary>
    Public Sub PutString(ByVal pSectionName As String, ByVal pKeyWord As String, ByVal pPutVal As String)
        Dim outBuf(0) As String
        setBuf(pSectionName, pKeyWord, pPutVal, outBuf)

        Try
            IO.File.WriteAllLines(FullPath, outBuf, System.Text.Encoding.Default)
            Init(FullPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub PutInt(ByVal pSectionName As String, ByVal pKeyWord As String, ByVal pPutVal As Integer)
        Dim outBuf(0) As String
        setBuf(pSectionName, pKeyWord, CStr(pPutVal), outBuf)
        writeFile(outBuf)
    End Sub
    Public Sub PutLong(ByVal pSectionName As String, ByVal pKeyWord As String, ByVal pPutVal As Long)
        Dim outBuf(0) As String
        setBuf(pSectionName, pKeyWord, CStr(pPutVal), outBuf)
        writeFile(outBuf)
    End Sub
    Private Sub writeFile(ByRef outBuf As String())
        Try
            IO.File.WriteAllLines(FullPath, outBuf, System.Text.Encoding.Default)
            Init(FullPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Serialises SectionList line by line into oOutBuf. Every key that matches in the target
    ''' section gets the new value but keeps its keyword spelling and comment.
    ''' </summary>
    Private Sub setBuf(ByVal pSectionName As String, ByVal pKeyWord As String, ByVal pPutVal As String, ByRef oOutBuf As String())
        Dim ln As Integer = 0
        Dim updated As Boolean = False

        ' ln counts the lines written so far. Whenever ln reaches UBound the array grows by 100,
        ' so index ln - 1 is always in range.
        Dim lnStr(100) As System.Text.StringBuilder
        For Each secFile In SectionList
            Dim isTargetSection As Boolean = False
            Dim updateSection As Boolean = False
            If secFile.sectionName = vbCr Then
                ln += 1
                If UBound(lnStr) = ln Then ReDim Preserve lnStr(ln + 100)
                lnStr(ln - 1) = New System.Text.StringBuilder
            ElseIf secFile.sectionName <> "" Then
                ln += 1
                If UBound(lnStr) = ln Then ReDim Preserve lnStr(ln + 100)
                lnStr(ln - 1) = New System.Text.StringBuilder("[" & secFile.sectionName & secFile.sectionComment)

                If pSectionName.ToUpper = secFile.sectionName.ToUpper Then isTargetSection = True
            End If

            If secFile.itemList.Count > 0 Then
                For Each itm In secFile.itemList
                    ln += 1
                    If UBound(lnStr) = ln Then ReDim Preserve lnStr(ln + 100)
                    lnStr(ln - 1) = New System.Text.StringBuilder
                    ' Blank-line markers leave an empty builder, which becomes an empty line.
                    If itm.keyword <> vbCr Then
                        If isTargetSection And itm.keyword.ToUpper = pKeyWord.ToUpper Then
                            updated = True
                            updateSection = True
                            lnStr(ln - 1).Append(itm.keyword & "=" & pPutVal)
                        ElseIf itm.keyword <> "" Then
                            lnStr(ln - 1).Append(itm.keyword & "=" & itm.operand)
                        End If
                        lnStr(ln - 1).Append(itm.opComment)
                    End If
                Next
            End If

            ' 기존에 키워드가 존재하지 않으면
            If isTargetSection And updateSection = False Then
                ' The key is added after the section's last item, which may come after trailing
                ' blank lines. If the section appears twice, each copy gets the line.
                ln += 1
                If UBound(lnStr) = ln Then ReDim Preserve lnStr(ln + 100)
                lnStr(ln - 1) = New System.Text.StringBuilder(pKeyWord & "=" & pPutVal)
                updated = True
            End If
        Next

        ' If no section matched, a new header and key are added at the end of the file, so ln is
        ' at least 2 here.
        If updated = False Then
            ln += 1
            If UBound(lnStr) = ln Then ReDim Preserve lnStr(ln + 100)
            lnStr(ln - 1) = New System.Text.StringBuilder("[" & pSectionName & "]")
            ln += 1
            lnStr(ln - 1) = New System.Text.StringBuilder(pKeyWord & "=" & pPutVal)
        End If

        If ln > 0 Then
            ReDim Preserve lnStr(ln - 1)
        End If

        ' Turns the trimmed builder array into one string per output line for File.WriteAllLines.
        ReDim oOutBuf(UBound(lnStr))
        For i As Integer = 0 To UBound(lnStr)
            oOutBuf(i) = lnStr(i).ToString
        Next
    End Sub

End Class
