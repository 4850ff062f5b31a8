Imports System.IO
Imports System.Xml.Schema
Imports Net.Talnotra.FileDefaultIconChanger.Files

''' <summary>
''' The history kept across runs: data.xml, its schema and DataFileManager's rules.
''' </summary>
<Collection("Program")>
Public Class DataFileTests

    ''' <summary>
    ''' The schema file is looked up in the Files folder under the test binaries.
    ''' </summary>
    Private Shared ReadOnly Schema As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "FileDefaultIconChangerDataFile.xsd")

    <Fact>
    Public Sub SavedFile_LoadsBackTheSameThroughTheSchema()
        ' Every part of the version is non-zero, so a version lost or cut short on save would
        ' show.
        Dim data As New DataFile() With {.ProductVersion = New Version(1, 2, 3, 4)}
        Dim changed As New DateTime(2026, 12, 1, 10, 30, 0, DateTimeKind.Local)
        ' The txt history includes an item with no file name, and the log history holds a negative
        ' index. Together they cover the optional attribute and a signed value.
        data.History.Add("txt", New IconHistory() From {
            New IconHistoryItem() With {.FileName = Nothing, .IconIndex = 0, .UpdateDate = changed},
            New IconHistoryItem() With {.FileName = "C:\icons\a.ico", .IconIndex = 2, .UpdateDate = changed.AddDays(1)}})
        data.History.Add("log", New IconHistory() From {
            New IconHistoryItem() With {.FileName = "b.dll", .IconIndex = -3, .UpdateDate = changed}})
        data.History("txt").Extension = "txt"
        data.History("log").Extension = "log"
        ' GetTempFileName creates an empty file, so Save has to overwrite a file that already
        ' exists.
        Dim fileName As String = Path.GetTempFileName()

        data.Save(fileName)
        ' Loading validates against the schema, so this checks that what Save writes is valid as
        ' well as complete.
        Dim loaded As DataFile = DataFile.FromFile(fileName, Schema)

        Assert.Equal(data.ProductVersion, loaded.ProductVersion)
        For Each extension As String In {"txt", "log"}
            Assert.Equal(extension, loaded.History(extension).Extension)
            ' Items are compared as tuples in order, so the order, the file names, the indexes and
            ' the dates must all survive the round trip.
            Assert.Equal(data.History(extension).Select(Function(i) Tuple.Create(i.FileName, i.IconIndex, i.UpdateDate)),
                         loaded.History(extension).Select(Function(i) Tuple.Create(i.FileName, i.IconIndex, i.UpdateDate)))
        Next

        ' A save that fails partway through the XML leaves the previous file in place.
        data.History("log").Add(New IconHistoryItem() With {.FileName = "c" & ChrW(1) & ".dll"})
        ' ChrW(1) is not allowed in XML, so the writer throws while it writes the attribute.
        Assert.Throws(Of ArgumentException)(Sub() data.Save(fileName))
        ' The log history on disk still has the single item from the earlier save.
        Assert.Equal(1, DataFile.FromFile(fileName, Schema).History("log").Count)
    End Sub

    <Fact>
    Public Sub FileBreakingTheSchema_TurnsHistoryOff()
        ProgramFixture.Reset()
        Directory.CreateDirectory(ProgramFixture.DataFolder)
        ' The file has the right root element and namespace, but its Application and IconHistories
        ' elements are empty, and validation rejects it.
        File.WriteAllText(ProgramFixture.DataFileName, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf &
            "<FileDefaultIconChangerDataFile fileVersion=""1.0.0.0"" xmlns=""http://talnotra.net/xsd/FileDefaultIconChangerDataFile.xsd"">" &
            "<Application /><IconHistories /></FileDefaultIconChangerDataFile>")
        Dim manager As New DataFileManager()

        ' Loading through the schema directly shows that the failure is a schema validation error.
        Assert.Throws(Of XmlSchemaValidationException)(Sub() DataFile.FromFile(ProgramFixture.DataFileName, Schema))

        manager.Initialize()
        ' Answer must be armed before LoadOrCreateNew, because the message window it opens is
        ' modal and blocks until closed.
        ProgramFixture.Answer(Of Form)(Sub(message) message.Close())
        manager.LoadOrCreateNew()

        ' After the failure, history is turned off and nothing from the broken file is used.
        Assert.False(manager.Enabled)
        Assert.False(manager.Contains("txt"))
    End Sub

    <Fact>
    Public Sub AddHistoryItem_AddsNewPairsAndDatesKnownOnesOnlyWhenAsked()
        ProgramFixture.Reset()
        Dim manager As New DataFileManager()
        manager.Initialize()
        ' Reset leaves no data file, so LoadOrCreateNew starts with no history.
        manager.LoadOrCreateNew()
        ' A function is used so that each check reads the current txt history, not a copy fetched
        ' earlier.
        Dim history = Function() manager.DataFile.History("txt")
        Dim longAgo As New DateTime(2000, 1, 1)

        manager.AddHistoryItem("txt", "a.ico", 0, False)
        ' The date is moved back so the test can see whether a second call with False touches it.
        history()(0).UpdateDate = longAgo
        manager.AddHistoryItem("txt", "a.ico", 0, False)

        Assert.Equal(1, history().Count)
        Assert.Equal(longAgo, history()(0).UpdateDate)

        ' Passing True re-dates the existing pair. The different index that follows is a new pair
        ' and is added after it.
        manager.AddHistoryItem("txt", "a.ico", 0, True)
        manager.AddHistoryItem("txt", "a.ico", 1, False)

        Assert.NotEqual(longAgo, history()(0).UpdateDate)
        Assert.Equal({0, 1}, history().Select(Function(i) i.IconIndex))
        Assert.True(manager.Contains("txt"))
    End Sub
End Class
