Imports System.Reflection
Imports Mono.Data.Sqlite

''' <summary>
''' Answers the program's modal dialogs while they are open: message boxes (each text is kept in
''' Messages) and file dialogs. respond gets a message's text or a file dialog's title and returns
''' the button to click, or the file name to fill in; Nothing clicks OK or Yes, or Cancel.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Titles As New List(Of String)
    Private ReadOnly timer As New Timer With {.Interval = 100}
    Private ReadOnly respond As Func(Of String, String)
    Private ReadOnly other As Action(Of Form)
    Private ReadOnly handled As New HashSet(Of Form)

    ''' <summary>other is given each other window of the program that opens (a dialog of its own), from its message loop.</summary>
    Public Sub New(Optional ByVal respond As Func(Of String, String) = Nothing, Optional ByVal other As Action(Of Form) = Nothing)
        Me.respond = If(respond, Function(s) Nothing)
        Me.other = other
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If handled.Contains(f) OrElse Not f.Visible Then Continue For
            Dim kind As String = f.GetType().Name
            If kind = "MessageBoxForm" Then
                handled.Add(f)
                Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
                Messages.Add(text)
                Click(f, If(respond(text), "OK"), "OK", "Yes")
            ElseIf kind = "DialogForm" Then
                handled.Add(f)
                Titles.Add(f.Text)
                Dim answer As String = respond(f.Text)
                Dim owner = f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
                If answer Is Nothing Then
                    Click(f, "Cancel")
                ElseIf TypeOf owner Is FolderBrowserDialog Then
                    CType(owner, FolderBrowserDialog).SelectedPath = answer
                    Click(f, "OK")
                Else
                    Dim names = f.Controls.OfType(Of ComboBox)().Where(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList)
                    names.First().Text = answer
                    Click(f, "Open", "Save")
                End If
            ElseIf kind <> "frmMain" AndAlso other IsNot Nothing Then
                handled.Add(f)
                f.BeginInvoke(other, f)
            End If
        Next
    End Sub

    Public Shared Sub Click(ByVal f As Form, ByVal ParamArray names() As String)
        For Each name As String In names
            Dim b As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text = name)
            If b IsNot Nothing Then b.PerformClick() : Return
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class

''' <summary>Each test class closes the program's windows after each test.</summary>
Public MustInherit Class UiTest
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub
End Class

''' <summary>A fresh working folder holding data.mdb made from the schema and the sample data.</summary>
Friend Module Work
    Public ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function NewFolder(Optional ByVal withDatabase As Boolean = True) As String
        CloseAll()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "prio-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        If withDatabase Then MakeDatabase(Path.Combine(dir, "data.mdb"))
        Environment.CurrentDirectory = dir
        Browser.Install()
        Return dir
    End Function

    Public Sub MakeDatabase(ByVal file As String)
        SqliteConnection.CreateFile(file)
        Using conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            For Each script As String In {"schema.sql", Path.Combine("data", "sample.sql")}
                Using cmd As New SqliteCommand(IO.File.ReadAllText(Path.Combine(Here, script)), conn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Rows of a query on the working folder's data.mdb.</summary>
    Public Function Query(ByVal sql As String, Optional ByVal file As String = "data.mdb") As List(Of Object())
        Dim rows As New List(Of Object())
        Using conn As New SqliteConnection("Data Source=" & file)
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn), reader = cmd.ExecuteReader()
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>The program's main window as the program makes it, shown (its Load runs).</summary>
    Public Function ShowMain() As Global.Prioritization.frmMain
        Dim main As Global.Prioritization.frmMain = Global.Prioritization.My.MyProject.Forms.frmMain
        main.Show()
        Return main
    End Function

    ''' <summary>Starts the program in a new folder, sets its options, clicks Prioritize... and returns the messages shown.</summary>
    Public Function Prioritize(Optional ByVal setup As Action(Of Global.Prioritization.frmMain) = Nothing, Optional ByVal respond As Func(Of String, String) = Nothing) As List(Of String)
        NewFolder()
        Using d As New Dialogs(respond)
            Dim main = ShowMain()
            If setup IsNot Nothing Then setup(main)
            main.btnRun.PerformClick()
            Return d.Messages
        End Using
    End Function

    ''' <summary>Rows of a query keyed by their first column.</summary>
    Public Function Keyed(ByVal sql As String) As Dictionary(Of String, Object())
        Return Query(sql).ToDictionary(Function(r) Convert.ToString(r(0)))
    End Function

    ''' <summary>Closes the open windows and drops the program's default form instances, hidden ones too.</summary>
    Public Sub CloseAll()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Close()
            f.Dispose()
        Next
        Dim forms = Global.Prioritization.My.MyProject.Forms
        For Each p In forms.GetType().GetProperties().Where(Function(x) GetType(Form).IsAssignableFrom(x.PropertyType))
            p.SetValue(forms, Nothing)
        Next
    End Sub
End Module

''' <summary>A stand-in xdg-open on the tests' PATH: it notes what the program asks to open.</summary>
Friend Module Browser
    Public ReadOnly Log As String = Path.Combine(Path.GetTempPath(), "prio-xdg-open.log")

    Private installed As Boolean

    ''' <summary>Puts the stand-in on PATH once, and empties its log for the next test.</summary>
    Public Sub Install()
        If File.Exists(Log) Then File.Delete(Log)
        If installed Then Return
        installed = True
        Dim bin As String = Path.Combine(Path.GetTempPath(), "prio-bin")
        Directory.CreateDirectory(bin)
        Dim script As String = Path.Combine(bin, "xdg-open")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$@"" >> '" & Log & "'" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    ''' <summary>What was opened since the last call, waiting briefly for the launcher.</summary>
    Public Function Opened() As String
        For i As Integer = 1 To 50
            If File.Exists(Log) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        If Not File.Exists(Log) Then Return ""
        Threading.Thread.Sleep(100)
        Dim text As String = File.ReadAllText(Log)
        File.Delete(Log)
        Return text
    End Function
End Module
