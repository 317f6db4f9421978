' Reads an archive file whose first line opens a GALRITRA header element and whose body holds
' NRCS_RECORD elements, returning one parsed record per call. A constructor opens the file and
' parses the header into RXLHeader. GetRecord then reads forward line by line, keeping Offset as a
' character position and copying it into the Recovery counters; the second constructor accepts
' such a position and starts reading there. GetLastRecord scans backwards from the end of the file
' to find the final record number without reading the whole file. A separate helper class keeps a
' counter for each date key.
Imports System.IO
Imports System.Xml
Imports System.Text
Public Class RXLArchiveClass
    ''' <summary>
    ''' The constructors open this reader and GetRecord reads from it and closes it at end of file;
    ''' it stays Nothing when the named file does not exist.
    ''' </summary>
    Private _rxlFile As StreamReader
    Private _GotHeader As Boolean = False
    Private Const RXL_ID = "<GALRITRA "
    Private _Filename As String
    Public Class RXLHeaderClass

        Public Property SiteID As String = String.Empty
        Public Property OriginalPath As String = String.Empty
        Public Property Version As String = String.Empty
        Public Property ConversionDate As String = String.Empty

        Public Sub New()

        End Sub
        Public Sub New(SiteID As String, OriginalPath As String, Version As String, ConversionDate As String)
            Me.SiteID = SiteID
            Me.OriginalPath = OriginalPath
            Me.Version = Version
            Me.ConversionDate = ConversionDate
        End Sub
    End Class
    ''' <summary>
    ''' One archived record. The full constructor cleans the queue name and turns
    ''' ~CDATABEGIN~/~CDATAEND~ markers back into CDATA delimiters, while the empty constructor does
    ''' neither.
    ''' </summary>
    Public Class RXLRecord
        Public Property Recordnumber As Integer = -1
        Public Property RecordDate As String = String.Empty
        Public Property iNEWSQueue As String = String.Empty
        Public Property RolodexLetter As String = String.Empty
        Public Property OriginalFile As String = String.Empty
        Public Property NSMLRecord As String = String.Empty
        Public Sub New()

        End Sub
        Public Sub New(Recordnumber As Integer, RecordDate As String, iNEWSQueue As String, RolodexLetter As String, OriginalFile As String, NSMLRecord As String)
            Me.Recordnumber = Recordnumber
            Me.RecordDate = RecordDate
            ' With "-" as the replacement, ValidateQName never throws here: "NEWS.SHOW/6PM"
            ' becomes "NEWS-SHOW-6PM".
            Me.iNEWSQueue = ValidateQName(iNEWSQueue, "-")
            Me.RolodexLetter = RolodexLetter
            Me.OriginalFile = OriginalFile
            NSMLRecord = NSMLRecord.Replace("~CDATABEGIN~", "<![CDATA[")
            NSMLRecord = NSMLRecord.Replace("~CDATAEND~", "]]>")
            Me.NSMLRecord = NSMLRecord

        End Sub
        ''' <summary>
        ''' Each illegal character found is replaced everywhere in the name. When ReplaceIllegalWith
        ''' is empty, an ArgumentException is thrown instead, at the first listed character that
        ''' appears. A name with none comes back unchanged, and because QName is ByRef the caller's
        ''' variable also receives the changed name.
        ''' </summary>
        Private Function ValidateQName(ByRef QName As String, Optional ReplaceIllegalWith As String = "") As String
            ' Static, so the array is built once and shared by every record.
            Static IllegalChar() As String = New String() {"?", "/", ",", "\", "|", "<", ">", "*", ".", ":", """"}

            For i As Integer = 0 To IllegalChar.Length - 1
                If QName.Contains(IllegalChar(i)) Then
                    If ReplaceIllegalWith.Length > 0 Then
                        QName = QName.Replace(IllegalChar(i), ReplaceIllegalWith)
                    Else
                        Throw New ArgumentException("Queue name contains illegal character(s)!")
                    End If
                End If
            Next

            Return QName
        End Function
    End Class
    Public Property RXLHeader As New RXLHeaderClass
    Public Property EndOfRXL As Boolean = False
    Public Property UseLongMonthNames As Boolean = False

    ''' <summary>
    ''' Offset starts at 0 and the header is parsed at once; if the file does not exist, nothing is
    ''' opened, the header keeps its empty values and GetRecord has no reader.
    ''' </summary>
    Public Sub New(Filename As String)
        _Filename = Filename
        If My.Computer.FileSystem.FileExists(Filename) Then
            _rxlFile = New IO.StreamReader(Filename, System.Text.Encoding.UTF8)
            Offset = 0
            GetRXLHeader(New System.IO.FileInfo(Filename))
        End If

    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Both the reader's underlying stream and Offset are set to RecoveryPosition, while
    ''' GetRXLHeader still reads the header separately from the start of the file.
    ''' </summary>
    Public Sub New(Filename As String, RecoveryPosition As Long)
        _Filename = Filename
        If My.Computer.FileSystem.FileExists(Filename) Then
            _rxlFile = New IO.StreamReader(Filename)
            _rxlFile.BaseStream.Position = RecoveryPosition
            Offset = RecoveryPosition
            GetRXLHeader(New System.IO.FileInfo(Filename))
        End If

    End Sub

    ''' <summary>
    ''' Checks only the first line for the GALRITRA marker, then rewinds the underlying stream to
    ''' position 0.
    ''' </summary>
    Private Function ValidateRXL(sr As IO.StreamReader) As Boolean

        Dim rxlline As String = sr.ReadLine
        sr.BaseStream.Position = 0
        If rxlline.Contains(RXL_ID) Then
            Return True
        End If
        Return False
    End Function
    Public Property Version As String
    ''' <summary>
    ''' This is -1 until a constructor opens a file, then the count of characters consumed, with
    ''' each line counted as its length plus Environment.NewLine. GetRecord sets it back to -1 at
    ''' end of file.
    ''' </summary>
    Public Property Offset As Long = -1
    Public Property RecordCount As Long = 0

    ''' <summary>
    ''' Reopens and scans the file on every read, so repeated access repeats the backward search.
    ''' </summary>
    Public ReadOnly Property LastRecord As Long
        Get
            Return GetLastRecord()
        End Get
    End Property

    ''' <summary>
    ''' Returns the RECORDNUMBER of the last record. It returns -1 if no record start is found or
    ''' the number is not numeric, and 0 if the collected tail does not load as XML.
    ''' </summary>
    Private Function GetLastRecord() As Long
        Dim filestream As IO.FileStream
        Dim filetext As String = String.Empty

        filestream = New IO.FileStream(Me._Filename, FileMode.Open, FileAccess.Read)

        If filestream.CanSeek Then
            filestream.Seek(0, SeekOrigin.End)

            Do Until filetext.Contains("<NRCS_RECORD ")
                ' Each pass moves back two bytes and reads one, a net step of one byte backwards,
                ' and prepends that byte as a character. The search gives up once the position
                ' drops to 13 or below.
                If filestream.Position > 13 Then  'last bits of file
                    filestream.Position = filestream.Position - 2
                Else
                    filestream.Close()
                    Return -1
                End If
                filetext = Chr(filestream.ReadByte) & filetext
            Loop

            filestream.Close()
            ' The tail runs from the last "<NRCS_RECORD " to the end, so wrapping it in a GALRITRA
            ' element gives the parser a single root.
            filetext = "<GALRITRA>" & filetext.Trim
            If Not filetext.Contains("</GALRITRA>") Then
                ' The skipped last byte usually leaves "</GALRITRA" without its ">", and this
                ' restores it.
                If filetext.Contains("</GALRITRA") Then filetext = filetext.Replace("</GALRITRA", "</GALRITRA>")
            End If
            Dim LastRecordNumber As String
            Dim xdoc As New XmlDocument
            Try
                xdoc.LoadXml(filetext)

            Catch ex As Exception
                MsgBox("Error loading last record for determining record count: " & vbCrLf & ex.Message)
                Return 0
            End Try
            ' Only the first NRCS_RECORD in the tail is read, and it is the file's last record
            ' because the scan stopped at the nearest record start.
            LastRecordNumber = xdoc.GetElementsByTagName("NRCS_RECORD").Item(0).Attributes.GetNamedItem("RECORDNUMBER").InnerText
            If IsNumeric(LastRecordNumber) Then
                Return CLng(LastRecordNumber)
            End If


        End If

        Return -1

    End Function
    ''' <summary>
    ''' Reads bytes only up to the end of the header's first line and closes the element by hand, so
    ''' only the opening tag's attributes are parsed.
    ''' </summary>
    Private Sub GetRXLHeader(Filename As IO.FileInfo)

        Dim filestream As New IO.FileStream(Filename.FullName, FileMode.Open, FileAccess.Read)
        Dim sb As New Text.StringBuilder()
        Dim InChar As String = String.Empty

        ' Skips leading bytes until the first "<", the start of the header element. Both reads stop
        ' at the end of the file.
        Do Until InChar.StartsWith("<") OrElse filestream.Position >= filestream.Length
            InChar = Chr(filestream.ReadByte)
        Loop
        sb.Append(InChar)
        ' Keeps reading until a CRLF has been collected after non-blank text; "<GALRITRA
        ' SITEID=...>" followed by CRLF ends the loop.
        While (Not sb.ToString.Contains(vbCrLf) OrElse sb.ToString.Trim.Length <= 0) AndAlso filestream.Position < filestream.Length   'could get a blank line from edited RXL file or new installation
            sb.Append(Chr(filestream.ReadByte))
        End While
        filestream.Close()
        ' With the closing tag added, "<GALRITRA SITEID="A">" + CRLF + "</GALRITRA>" loads as an
        ' empty element whose attributes fill RXLHeader.
        sb.Append("</GALRITRA>")
        Dim xdoc As New XmlDocument()
        Dim headerelement As XmlElement

        ' A header that fails to load is logged, and its text is appended to BadXMLRecord.log in
        ' the application folder. The failure is then shown in a message box and rethrown as
        ' ApplicationException.
        Try
            xdoc.LoadXml(sb.ToString) 'will throw exception if not valid galritra export header
        Catch ex As Exception
            Logger.Logit("xml will not load:  | " & ex.Message, False)
            My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\BadXMLRecord.log", "Err: " & ex.Message & Environment.NewLine & sb.ToString, True)
            MsgBox("Please send:" & Environment.NewLine & My.Application.Info.DirectoryPath & "\BadXMLRecord.log to Galritra for analysis!", MsgBoxStyle.Exclamation)
            Throw New ApplicationException(ex.Message)

        End Try

        ' Attributes missing from the header element come back from GetAttribute as empty strings.
        headerelement = xdoc("GALRITRA")
        RXLHeader.SiteID = headerelement.GetAttribute("SITEID")
        RXLHeader.OriginalPath = headerelement.GetAttribute("ORIGINALPATH")
        RXLHeader.Version = headerelement.GetAttribute("VERSION")
        RXLHeader.ConversionDate = headerelement.GetAttribute("CONVERSIONDATE")


    End Sub

    ''' <summary>
    ''' Returns the next record whose RECORDNUMBER equals rxl.RecordCount, passing over records with
    ''' other numbers below it. It returns Nothing once the stream ends.
    ''' </summary>
    Public Function GetRecord() As RXLRecord
        Dim sb As New Text.StringBuilder
        Dim CurrentLine As String = String.Empty
        Dim RecNumber As Long = -1
        Dim xdoc As New XmlDocument()
        While Not RecNumber = rxl.RecordCount
            CurrentLine = String.Empty
            sb.Clear()
            ' Lines before the record start are read and counted into Offset but not kept; only
            ' the "<NRCS_RECORD " line is appended.
            Do Until CurrentLine.StartsWith("<NRCS_RECORD ") Or _rxlFile.EndOfStream
                Try
                    CurrentLine = _rxlFile.ReadLine

                Catch ex As Exception
                    Throw New ApplicationException("Failed to get record: " & ex.Message)

                End Try
                ' A 40-character line adds 42 to Offset where Environment.NewLine is two
                ' characters.
                Offset += (CurrentLine.LongCount + Environment.NewLine.Length)
                If CurrentLine.Contains("<NRCS_RECORD ") Then sb.Append(CurrentLine)
            Loop


            ' Every line up to and including the one starting "</NRCS_RECORD" is appended, so sb
            ' holds one whole record element.
            Do Until CurrentLine.StartsWith("</NRCS_RECORD") Or _rxlFile.EndOfStream
                Try
                    CurrentLine = _rxlFile.ReadLine

                Catch ex As Exception
                    Throw New ApplicationException("Failed to get record: " & ex.Message)
                End Try
                Offset += (CurrentLine.LongCount + Environment.NewLine.Length)
                sb.Append(CurrentLine)

            Loop

            ' Reaching end of stream here, even right after a closing line, ends reading: the
            ' reader is closed, Offset becomes -1 and EndOfRXL is set for the caller.
            If _rxlFile.EndOfStream Then
                EndOfRXL = True
                _rxlFile.Close()
                Offset = -1
                Return Nothing
            End If

            Try
                xdoc.LoadXml(sb.ToString)
                RecNumber = CLng(xdoc("NRCS_RECORD").GetAttribute("RECORDNUMBER"))
                ' A record number beyond rxl.RecordCount stops reading. The exception thrown here
                ' is caught by the Catch below, so it is also written to BadXMLRecord.log before
                ' being rethrown.
                If RecNumber > rxl.RecordCount Then
                    Logger.Logit("Recovery offset puts file position beyond expected record number! (Offset=" & Offset.ToString & " Expected Record=" & rxl.RecordCount.ToString & " Actual Record=" & RecNumber.ToString & " File=" & _Filename & ")", False)
                    Dim msg As String = "Recovery Point Offset is beyond expected record number!" & vbCrLf & "Cannot Continue!" & vbCrLf & "Please send " & Logger.LogFileName & " to Galritra for analysis!"
                    OpenFolderAndSelectFile(Logger.LogFileName)
                    Throw New ApplicationException(msg)
                End If
            Catch ex As Exception
                Logger.Logit("XML will not load:  | " & ex.Message, False)
                My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\BadXMLRecord.log", "Err: " & ex.Message & Environment.NewLine & sb.ToString, True)
                MsgBox("Please send:" & Environment.NewLine & My.Application.Info.DirectoryPath & "\BadXMLRecord.log to Galritra for analysis!", MsgBoxStyle.Exclamation)
                OpenFolderAndSelectFile(My.Application.Info.DirectoryPath & "\BadXMLRecord.log")

                Throw New ApplicationException(ex.Message)

            End Try

        End While
        ' After the loop, xdoc still holds the record whose number matched.
        Dim RecordElement As XmlElement = xdoc("NRCS_RECORD")
        ' Each returned record advances the Recovery counters and stores the Offset just past it.
        Recovery.RecordNumber += 1
        Recovery.SessionRecords += 1
        Recovery.Offset = Offset
        Me.RecordCount += 1

        ' InnerText joins all text inside the record, CDATA content included, and RXLRecord then
        ' replaces the tilde markers in it.
        GetRecord = New RXLRecord(CInt(RecordElement.GetAttribute("RECORDNUMBER")), RecordElement.GetAttribute("DATE"), _
                                                            RecordElement.GetAttribute("INEWSQ"), _
                                                            RecordElement.GetAttribute("IFROLODEX"), _
                                                            RecordElement.GetAttribute("ORIGINALFILE"), RecordElement.InnerText)

    End Function

    ''' <summary>
    ''' Opens Explorer with the file selected, and does nothing when the file does not exist.
    ''' </summary>
    Public Sub OpenFolderAndSelectFile(Fullpath As String)

        Dim fileonly As New IO.FileInfo(Fullpath)
        If fileonly.Exists Then
            ' Quoting keeps a path with spaces as one argument after "/select,".
            If Fullpath.Contains(" ") Then Fullpath = """" & Fullpath & """"
            Process.Start("explorer.exe", "/select," & Fullpath)
        End If
    End Sub
End Class

Friend Class SampleRestore
    Public Class Sample_Type
        ''' <summary>
        ''' Keys are eight-character yyyymmdd strings, and each starts at 0.
        ''' </summary>
        Public YM As New Dictionary(Of String, Integer)

        Public Sub New()
            ' Every month gets days 1 to 31, so keys such as "19700231" also exist. Each year adds
            ' 372 keys, from 1970 through the current year.
            For year As Integer = 1970 To Now.Year
                For m As Integer = 1 To 12
                    For d As Integer = 1 To 31
                        YM.Add(year.ToString & m.ToString.PadLeft(2, "0"c) & d.ToString.PadLeft(2, "0"c), 0)
                    Next
                Next
            Next
        End Sub


        ''' <summary>
        ''' Index must be one of the keys built in the constructor; any other string makes the
        ''' Dictionary throw KeyNotFoundException.
        ''' </summary>
        Public Sub Increment(ByVal Index As String)
            YM(Index) += 1
        End Sub
    End Class
End Class
