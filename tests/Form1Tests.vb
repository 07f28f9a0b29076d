Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Maj_Totaux
Imports Mono.Data.Sqlite
Imports Xunit

' Each test makes a fresh Carnet_de_Vol.db from the shipped schema in a folder of its own, points
' the AppDomain's DataDirectory at it, and drives Form1 as the program does.
Public Class Form1Tests
    ''' <summary>
    ''' Opened once per test and kept open so the helpers below can seed and read back the same
    ''' database file the form works on.
    ''' </summary>
    Private ReadOnly connection As SqliteConnection

    Public Sub New()
        ' A random folder name gives each test its own database file, so rows written by one test
        ' never reach another.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        ' xUnit runs this constructor before each test, so DataDirectory is already set when a
        ' test creates its Form1.
        AppDomain.CurrentDomain.SetData("DataDirectory", folder)
        connection = New SqliteConnection("Data Source=" & Path.Combine(folder, "Carnet_de_Vol.db"))
        ' Opening the connection creates the empty file, which the schema script then fills with
        ' tables.
        connection.Open()
        Dim schema As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Carnet_de_Vol.sql"))
        Call New SqliteCommand(schema, connection).ExecuteNonQuery()
    End Sub

    ' Adds a page of logbook 1 from pairs of column name and value.
    Private Sub AddPage(ByVal page As Integer, ByVal ParamArray columnsAndValues() As Object)
        Dim command As New SqliteCommand("", connection)
        Dim names As New List(Of String) From {"N_PAGE", "N_CARNET"}
        command.Parameters.AddWithValue("@p0", page)
        command.Parameters.AddWithValue("@p1", 1)
        ' Arguments must come as name/value pairs; an odd count would read past the end of the
        ' array.
        For i As Integer = 0 To columnsAndValues.Length - 1 Step 2
            ' The parameter number is taken from names.Count before the name is added, so @pk
            ' lines up with the kth column. For AddPage(1, "D_ATE", d, "CLOTURE", True), D_ATE
            ' gets @p2 and CLOTURE gets @p3.
            command.Parameters.AddWithValue("@p" & names.Count, columnsAndValues(i + 1))
            names.Add(columnsAndValues(i))
        Next
        ' Only the page number, logbook 1 and the named columns are inserted; values go in as
        ' parameters, and column names are pasted into the SQL text.
        command.CommandText = "INSERT INTO Pagecdv (" & String.Join(", ", names) & ") VALUES (" &
            String.Join(", ", names.Select(Function(name, k) "@p" & k)) & ")"
        command.ExecuteNonQuery()
    End Sub

    Private Function Stored(ByVal page As Integer, ByVal column As String) As Object
        ' A column holding NULL comes back as DBNull.Value, which the tests compare against to
        ' show a total was left untouched.
        Dim command As New SqliteCommand("SELECT " & column & " FROM Pagecdv WHERE N_PAGE = @page", connection)
        command.Parameters.AddWithValue("@page", page)
        Return command.ExecuteScalar()
    End Function

    Private Shared Function ShownForm() As Form1
        Dim form As New Form1()
        ' Show raises the form's Load event, so the form has already loaded its pages when this
        ' returns.
        form.Show()
        Return form
    End Function

    ' Clicks "Démarrer" and returns the text of each message box shown, closing each in turn.
    Private Shared Function ClickDemarrer(ByVal form As Form1) As List(Of String)
        Dim shown As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread, so it still fires while a modal message
        ' box blocks PerformClick.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick,
            Sub()
                ' The open forms are copied first because Close removes them from the collection
                ' during the loop.
                For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If box IsNot form Then
                        ' Any other open form is taken to be a message box, and its private
                        ' msgbox_text field is read by reflection.
                        shown.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                        box.Close()
                    End If
                Next
            End Sub
        closer.Start()
        ' PerformClick returns only after the click handler and every box it shows have finished,
        ' so the list is in display order.
        form.Button1.PerformClick()
        ' Disposing stops the timer so it cannot close forms after this click.
        closer.Dispose()
        Return shown
    End Function

    <Fact>
    Public Sub Load_FillsThePagesOfTheLogbook()
        AddPage(1, "D_ATE", #1/2/2024#, "CLOTURE", True, "TJ_SOLO", 12.45)
        AddPage(2)
        Dim form As Form1 = ShownForm()
        Assert.Equal("Mise à jour des Totaux dans Carnet Bleu", form.Text)
        Assert.Equal(2, form.Carnet_de_VolDataSet.Pagecdv.Rows.Count)
        Assert.Equal(12.45, form.Carnet_de_VolDataSet.Pagecdv.Rows(0)("TJ_SOLO"))
        form.Close()
    End Sub

    <Fact>
    Public Sub Demarrer_SavesRunningTotalsAndCloses()
        AddPage(1, "D_ATE", #1/2/2024#, "CLOTURE", True, "TJ_SOLO", 12.45, "TIFR", 10)
        AddPage(2, "D_ATE", #2/2/2024#, "CLOTURE", True, "JSOLO", 1.3, "IFR", 2)
        AddPage(3, "D_ATE", #3/2/2024#, "JSOLO", 0.5)
        AddPage(4)
        Dim form As Form1 = ShownForm()
        Assert.Equal({"Totaux modifiés"}, ClickDemarrer(form))
        Assert.True(form.IsDisposed)
        ' Totals are hours.minutes with a minute carry: 12h45 plus 1h30 gives 14.15, while TIFR 10
        ' plus IFR 2 gives 12 with no carry.
        Assert.Equal(14.15, Stored(2, "TJ_SOLO"))
        Assert.Equal(12L, Stored(2, "TIFR"))
        ' Page 3 is open but dated and still gets a total: 14h15 plus 0h50 gives 15.05.
        Assert.Equal(15.05, Stored(3, "TJ_SOLO"))
    End Sub

    <Fact>
    Public Sub Demarrer_WhileTheSecondPageIsOpen_SavesNothingAndStaysOpen()
        AddPage(1, "D_ATE", #1/2/2024#, "CLOTURE", True, "TJ_SOLO", 12.45)
        AddPage(2, "JSOLO", 1.3)
        Dim form As Form1 = ShownForm()
        Assert.Empty(ClickDemarrer(form))
        Assert.True(form.Visible)
        ' Page 2 has neither a date nor CLOTURE, so no box appears, the form stays open and the
        ' total stays NULL.
        Assert.Equal(DBNull.Value, Stored(2, "TJ_SOLO"))
        form.Close()
    End Sub

    <Fact>
    Public Sub Demarrer_WhenTheSaveFails_ShowsUpdateFailedThenTheRowErrorAndCloses()
        AddPage(1, "D_ATE", #1/2/2024#, "CLOTURE", True, "TJ_SOLO", 12.45)
        AddPage(2, "D_ATE", #2/2/2024#, "JSOLO", 1.3)
        AddPage(3)
        ' The trigger aborts every UPDATE on Pagecdv, making the form's save fail.
        Call New SqliteCommand("CREATE TRIGGER refuse BEFORE UPDATE ON Pagecdv BEGIN SELECT RAISE(ABORT, 'page refused'); END", connection).ExecuteNonQuery()
        Dim form As Form1 = ShownForm()
        Dim shown As List(Of String) = ClickDemarrer(form)
        Assert.Equal(2, shown.Count)
        Assert.Equal("Update failed", shown(0))
        Assert.Contains("page refused", shown(1))
        Assert.True(form.IsDisposed)
        Assert.Equal(DBNull.Value, Stored(2, "TJ_SOLO"))
    End Sub

    ' Previous totals that are null or zero keep the stored total, empty page values count as 0,
    ' counts add with no minute carry, a closed page with no date is computed, and nothing from the
    ' first open page on is.
    <Fact>
    Public Sub Demarrer_FollowsTheRulesOfTheRunningTotals()
        AddPage(1, "D_ATE", #1/2/2024#, "CLOTURE", True, "TJ_DC", 0.0, "TIFR", 4, "T_ATT", 58, "TSIMU", 1.1)
        AddPage(2, "CLOTURE", True, "NSOLO", 1.0, "TN_SOLO", 7.5, "JDC", 2.0, "TJ_DC", 5.0, "ATTERRO", 5, "SIMU", 0.2)
        AddPage(3, "SIMU", 1.0, "TSIMU", 9.0)
        AddPage(4, "D_ATE", #4/2/2024#, "CLOTURE", True, "SIMU", 1.0, "TSIMU", 0.5)
        ClickDemarrer(ShownForm())
        Assert.Equal(7.5, Stored(2, "TN_SOLO"))
        Assert.Equal(5.0, Stored(2, "TJ_DC"))
        ' TIFR 4 plus an empty IFR counts as 4, while T_ATT 58 plus ATTERRO 5 gives 63 with no
        ' minute carry.
        Assert.Equal(4L, Stored(2, "TIFR"))
        Assert.Equal(63L, Stored(2, "T_ATT"))
        Assert.Equal(1.3, Stored(2, "TSIMU"))
        ' Page 3 is neither dated nor closed, so its TSIMU and the closed page 4 after it keep
        ' their stored values.
        Assert.Equal(9.0, Stored(3, "TSIMU"))
        Assert.Equal(0.5, Stored(4, "TSIMU"))
    End Sub
End Class
