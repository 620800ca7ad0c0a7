''' <summary>
''' Opens the main window in a fresh working folder, with and without data.mdb, and checks start-up:
''' the title and default PUR years, or the database prompt and its error message.
''' </summary>
<Collection("UI")>
Public Class StartTests
    Inherits UiTest

    <Fact>
    Public Sub StartFindsDatabaseAndFillsYears()
        NewFolder()
        Using d As New Dialogs()
            Dim main = ShowMain()
            Assert.EndsWith("Ver. 4", main.Text)
            Assert.Equal("2014", main.txtYearPUR.Text)
            Assert.Equal("2012", main.txtYearPURfrom.Text)
            Assert.Empty(d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutDatabaseAsksThenCloses()
        NewFolder(withDatabase:=False)
        Using d As New Dialogs()
            Dim main = ShowMain()
            Assert.Equal({"Database for prioritization"}, d.Titles)
            Assert.Equal({"Invalid database, please try again."}, d.Messages)
            ' Closing may either dispose the window or just hide it; both pass.
            Assert.True(main.IsDisposed OrElse Not main.Visible)
        End Using
    End Sub
End Class
