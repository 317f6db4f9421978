Imports Galritra

''' <summary>
''' Reads .rxl files directly through RXLArchiveClass, one record at a time, with no server upload.
''' </summary>
Public Class RxlArchiveTests
    <Fact>
    Public Sub ReadsTheHeaderThenEachRecordInNumberOrder()
        FreshStart()
        Dim file As String = WriteRxl(NewFolder(), "h.rxl", Record("20240105", "SHOW", "A", Story("0")),
                                      Record("20240106", "NEWS", "B", "<nsml>~CDATABEGIN~x < y~CDATAEND~</nsml>"), Record("20240107", "LATE", "C", Story("2")))
        Dim archive As New RXLArchiveClass(file)
        Distribution.rxl = archive

        Assert.Equal({"WKRP", "ARCHIVE.OLD", "2.1", "20240301"}, {archive.RXLHeader.SiteID, archive.RXLHeader.OriginalPath, archive.RXLHeader.Version, archive.RXLHeader.ConversionDate})
        ' LastRecord is the highest record number: 2 for three records numbered from 0.
        Assert.Equal(2, archive.LastRecord)
        Dim first As RXLArchiveClass.RXLRecord = archive.GetRecord()
        Assert.Equal({"0", "20240105", "SHOW", "A", "story0", Story("0")}, {first.Recordnumber.ToString(), first.RecordDate, first.iNEWSQueue, first.RolodexLetter, first.OriginalFile, first.NSMLRecord})
        Assert.Equal("<nsml><![CDATA[x < y]]></nsml>", archive.GetRecord().NSMLRecord)
        Assert.Equal(2, archive.GetRecord().Recordnumber)
        ' Past the last record, GetRecord returns Nothing and EndOfRXL becomes true.
        Assert.Null(archive.GetRecord())
        Assert.True(archive.EndOfRXL)

        Dim headerOnly As String = IO.Path.Combine(NewFolder(), "header.rxl")
        ' Only the first line, the header with no closing tag, is written; it must still be enough
        ' to read the header.
        IO.File.WriteAllText(headerOnly, IO.File.ReadAllLines(file)(0))
        Assert.Equal("WKRP", New RXLArchiveClass(headerOnly).RXLHeader.SiteID)
    End Sub

    <Fact>
    Public Sub RecordsBelowTheCountReadAreSkippedAndAGapStopsTheRead()
        FreshStart()
        Dim file As String = WriteRxl(NewFolder(), "n.rxl", Record("20240105", "Q", "A", Story("0")), Record("20240105", "Q", "A", Story("1")))
        ' RecordCount = 1 makes GetRecord skip record 0, so the first read yields record 1.
        Dim archive As New RXLArchiveClass(file) With {.RecordCount = 1}
        Distribution.rxl = archive
        Assert.Equal(Story("1"), archive.GetRecord().NSMLRecord)

        Dim gap As String = IO.Path.Combine(NewFolder(), "gap.rxl")
        ' Renumbering the second record to 2 leaves a gap after record 0.
        IO.File.WriteAllText(gap, IO.File.ReadAllText(file).Replace("RECORDNUMBER=""1""", "RECORDNUMBER=""2"""))
        archive = New RXLArchiveClass(gap)
        Distribution.rxl = archive
        archive.GetRecord()
        ' Reading across the gap raises one box, answered OK, then throws. The error log names the
        ' cause.
        Answering({DialogResult.OK}, Sub() Assert.ThrowsAny(Of Exception)(Function() archive.GetRecord()))
        Assert.Contains("beyond expected record number", IO.File.ReadAllText(IO.Path.Combine(ProgramFolder, "ArcDistError.log")))
    End Sub

    <Fact>
    Public Sub QueueNamesGetDashesForCharactersAQueueCannotHold()
        ' Each of ? / | < > * . : " , and \ becomes a dash. The comma and backslash sit together,
        ' which gives the double dash before K.
        Dim record As New RXLArchiveClass.RXLRecord(0, "20240105", "A?B/C|D<E>F*G.H:I""J,\K", "A", "f", "")
        Assert.Equal("A-B-C-D-E-F-G-H-I-J--K", record.iNEWSQueue)
    End Sub
End Class
