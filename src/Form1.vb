' Recomputes running totals row by row in the Pagecdv table of Carnet_de_VolDataSet and writes
' them back through PagecdvTableAdapter. A click on Button1 reloads the table, zeroes null entries
' with Maz, and walks the rows in order, handing each row and its predecessor to calcul_total.
' calcul_total adds the row's own values to the predecessor's totals, mostly through
' calcul_tps_carsep, an hours-and-minutes adder with carry. The walk stops at the first row that
' has no date and is not closed, then the changes are saved and the form closes. The constructor
' forces "." as the thread's decimal separator, which the string-based time arithmetic depends on.
Imports System.Globalization
Imports System.Threading

Public Class Form1
    ''' <summary>
    ''' Receives the value returned by PagecdvTableAdapter.MaxCarnet on each click of Button1.
    ''' </summary>
    Private v_carnetlocal As Integer

    ''' <summary>
    ''' Adds valtps1 to valtps2 when Signe is "+", otherwise subtracts it, and returns the result in
    ''' total. Both inputs are times written as hours, separator, minutes. Hours and minutes are
    ''' summed separately and then recombined, so "1.45" + "2.30" gives 3 hours and 75 minutes,
    ''' which becomes "4.15".
    ''' </summary>
    Private Sub calcul_tps_carsep(ByRef total As String, ByVal valtps1 As String, ByVal valtps2 As String, ByVal carsep As String, Optional ByVal Signe As Char = "+")
        Dim totarray1() As String
        Dim totarray2() As String
        Dim v_total1 As Integer
        Dim v_total2 As Integer
        Dim v_total_hr As Integer
        Dim v_total_min As Integer
        Dim v_res As String
        Dim v_valtps1 As String = ""

        ' A bare "0", as ToString gives for a zeroed column, is expanded here so that the Split
        ' below finds a minutes part.
        If valtps2 = "0" And carsep = "." Then
            valtps2 = "0.00"
        End If
        If valtps2 = "0" And carsep = "h" Then
            valtps2 = "0h 00m"
        End If
        If valtps1 = "0" And carsep = "." Then
            valtps1 = "0.00"
        End If
        If valtps1 = "0" And carsep = "h" Then
            valtps1 = "0h 00m"
        End If
        ' "Fixed" gives exactly two digits after the decimal separator, which the constructor sets
        ' to ".". So "1.5" becomes "1.50" and its minutes part is read as 50, not 5.
        v_res = Format(CDbl(valtps2), "Fixed")
        If valtps1 <> "" Then
            v_valtps1 = Format(CDbl(valtps1), "Fixed")
        End If

        If carsep = "h" Then
            v_res = Replace(v_res, "m", "")
            If v_valtps1 <> "" Then
                v_valtps1 = Replace(v_valtps1, "m", "")
            End If
        End If
        If Signe = "+" Then
            totarray1 = Split(v_res, carsep)
            ' Val reads the leading digits with "." as separator whatever the culture, so "4"
            ' gives 4.
            v_total1 = v_total1 + Val(totarray1(0))
            ' A one-digit minutes part is taken as tens of minutes: "5" counts as 50.
            If totarray1(1).Length = 1 Then
                v_total2 = v_total2 + Val(totarray1(1)) * 10
            Else
                v_total2 = v_total2 + Val(totarray1(1))
            End If
            If v_valtps1 <> "" Then
                totarray2 = Split(v_valtps1, carsep)
                v_total1 = v_total1 + Val(totarray2(0))
                If totarray2(1).Length = 1 Then
                    v_total2 = v_total2 + CDbl(totarray2(1)) * 10
                Else
                    v_total2 = v_total2 + CDbl(totarray2(1))
                End If
            End If
            ' Integer division and Mod carry whole hours out of the minutes. For example, 3 hours
            ' and 75 minutes become 4 hours and 15 minutes.
            If v_total2 > 59 Then
                v_total_hr = v_total1 + v_total2 \ 60
                v_total_min = v_total2 Mod 60
            Else
                v_total_hr = v_total1
                v_total_min = v_total2
            End If
        Else
            ' When valtps1 is "0.00" or "0h00", this block is skipped. The hour and minute
            ' counters then stay at zero, so total comes out as "0.00" or "0h 00m".
            If valtps1 <> "0.00" And valtps1 <> "0h00" Then
                totarray1 = Split(v_res, carsep)
                v_total1 = v_total1 + Val(totarray1(0))
                If totarray1(1).Length = 1 Then
                    v_total2 = v_total2 + Val(totarray1(1)) * 10
                Else
                    v_total2 = v_total2 + Val(totarray1(1))
                End If
                If v_valtps1 <> "" Then
                    totarray2 = Split(v_valtps1, carsep)
                    v_total1 = v_total1 - Val(totarray2(0))
                    If totarray2(1).Length = 1 Then
                        v_total2 = v_total2 - CDbl(totarray2(1)) * 10
                    Else
                        v_total2 = v_total2 - CDbl(totarray2(1))
                    End If
                End If
                ' Negative minutes borrow one hour. For "3.10" minus "1.45", 2 hours and -35
                ' minutes become 1 hour and 25 minutes.
                If v_total2 < 0 Then
                    v_total_hr = v_total1 - 1
                    v_total_min = 60 + v_total2
                Else
                    v_total_hr = v_total1
                    v_total_min = v_total2
                End If
            End If
        End If
        ' Minutes below 10 are padded with a zero, so 4 hours and 5 minutes give "4.05", or "4h
        ' 05m" with the "h" separator.
        If carsep = "h" Then
            If v_total_min < 10 Then
                total = v_total_hr & "h 0" & v_total_min & "m"
            Else
                total = v_total_hr & "h " & v_total_min & "m"
            End If
        Else
            If v_total_min < 10 Then
                total = v_total_hr & ".0" & v_total_min
            Else
                total = v_total_hr & "." & v_total_min
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces DBNull in every column that calcul_total reads from the current row with zero. This
    ''' lets ToString yield "0" and lets the numeric additions work. The row is changed in place, so
    ''' these zeros also reach the database on Update.
    ''' </summary>
    Private Sub Maz(ByRef dtr As DataRow)
        If dtr("JSOLO") Is System.DBNull.Value Then dtr("JSOLO") = 0.0
        If dtr("NSOLO") Is System.DBNull.Value Then dtr("NSOLO") = 0.0
        If dtr("JDC") Is System.DBNull.Value Then dtr("JDC") = 0.0
        If dtr("NDC") Is System.DBNull.Value Then dtr("NDC") = 0.0
        If dtr("MJCP") Is System.DBNull.Value Then dtr("MJCP") = 0.0
        If dtr("MNCP") Is System.DBNull.Value Then dtr("MNCP") = 0.0
        If dtr("MJCB") Is System.DBNull.Value Then dtr("MJCB") = 0.0
        If dtr("MNCB") Is System.DBNull.Value Then dtr("MNCB") = 0.0
        If dtr("MJDC") Is System.DBNull.Value Then dtr("MJDC") = 0.0
        If dtr("MNDC") Is System.DBNull.Value Then dtr("MNDC") = 0.0
        If dtr("EQJ") Is System.DBNull.Value Then dtr("EQJ") = 0.0
        If dtr("EQN") Is System.DBNull.Value Then dtr("EQN") = 0.0
        If dtr("INSDC") Is System.DBNull.Value Then dtr("INSDC") = 0.0
        If dtr("INSSOLO") Is System.DBNull.Value Then dtr("INSSOLO") = 0.0
        If dtr("SIMU") Is System.DBNull.Value Then dtr("SIMU") = 0.0
        ' IFR and ATTERRO get an integer zero. calcul_total adds them as plain numbers, not as
        ' hours and minutes.
        If dtr("IFR") Is System.DBNull.Value Then dtr("IFR") = 0
        If dtr("ITT") Is System.DBNull.Value Then dtr("ITT") = 0.0
        If dtr("ATTERRO") Is System.DBNull.Value Then dtr("ATTERRO") = 0
    End Sub

    ''' <summary>
    ''' Writes into row nr of dttmaj the previous row's totals (the T-prefixed columns of dtrp) plus
    ''' this row's own entries (the matching columns of dtrs). In Button1_Click, dtrs is that same
    ''' row nr. totcalc is reused by every block and is overwritten each time.
    ''' </summary>
    Private Sub calcul_total(ByVal dtrp As DataRow, ByVal dtrs As DataRow, ByRef dttmaj As DataTable, ByVal nr As Long)

        Dim totcalc As String = ""

        ' Every block below follows the same pattern. A previous total that is null or zero leaves
        ' row nr's total as it was. Otherwise the result string is parsed back with CDbl, whose
        ' "." separator comes from the constructor's culture.
        If Not dtrp("TJ_SOLO") Is System.DBNull.Value Then
            If dtrp("TJ_SOLO") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("JSOLO").ToString, dtrp("TJ_SOLO").ToString, ".", "+")
                dttmaj.Rows(nr)("TJ_SOLO") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TN_SOLO") Is System.DBNull.Value Then
            If dtrp("TN_SOLO") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("NSOLO").ToString, dtrp("TN_SOLO").ToString, ".", "+")
                dttmaj.Rows(nr)("TN_SOLO") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TJ_DC") Is System.DBNull.Value Then
            If dtrp("TJ_DC") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("JDC").ToString, dtrp("TJ_DC").ToString, ".", "+")
                dttmaj.Rows(nr)("TJ_DC") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TN_DC") Is System.DBNull.Value Then
            If dtrp("TN_DC") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("NDC").ToString, dtrp("TN_DC").ToString, ".", "+")
                dttmaj.Rows(nr)("TN_DC") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TMJ_CP") Is System.DBNull.Value Then
            If dtrp("TMJ_CP") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("MJCP").ToString, dtrp("TMJ_CP").ToString, ".", "+")
                dttmaj.Rows(nr)("TMJ_CP") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TMN_CP") Is System.DBNull.Value Then
            If dtrp("TMN_CP") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("MNCP").ToString, dtrp("TMN_CP").ToString, ".", "+")
                dttmaj.Rows(nr)("TMN_CP") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TMJ_CB") Is System.DBNull.Value Then
            If dtrp("TMJ_CB") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("MJCB").ToString, dtrp("TMJ_CB").ToString, ".", "+")
                dttmaj.Rows(nr)("TMJ_CB") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TMN_CB") Is System.DBNull.Value Then
            If dtrp("TMN_CB") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("MNCB").ToString, dtrp("TMN_CB").ToString, ".", "+")
                dttmaj.Rows(nr)("TMN_CB") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TMJ_DC") Is System.DBNull.Value Then
            If dtrp("TMJ_DC") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("MJDC").ToString, dtrp("TMJ_DC").ToString, ".", "+")
                dttmaj.Rows(nr)("TMJ_DC") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TMN_DC") Is System.DBNull.Value Then
            If dtrp("TMN_DC") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("MNDC").ToString, dtrp("TMN_DC").ToString, ".", "+")
                dttmaj.Rows(nr)("TMN_DC") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TEQJ") Is System.DBNull.Value Then
            If dtrp("TEQJ") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("EQJ").ToString, dtrp("TEQJ").ToString, ".", "+")
                dttmaj.Rows(nr)("TEQJ") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TEQN") Is System.DBNull.Value Then
            If dtrp("TEQN") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("EQN").ToString, dtrp("TEQN").ToString, ".", "+")
                dttmaj.Rows(nr)("TEQN") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TINSDC") Is System.DBNull.Value Then
            If dtrp("TINSDC") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("INSDC").ToString, dtrp("TINSDC").ToString, ".", "+")
                dttmaj.Rows(nr)("TINSDC") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TINSSOLO") Is System.DBNull.Value Then
            If dtrp("TINSSOLO") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("INSSOLO").ToString, dtrp("TINSSOLO").ToString, ".", "+")
                dttmaj.Rows(nr)("TINSSOLO") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TSIMU") Is System.DBNull.Value Then
            If dtrp("TSIMU") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("SIMU").ToString, dtrp("TSIMU").ToString, ".", "+")
                dttmaj.Rows(nr)("TSIMU") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("TIFR") Is System.DBNull.Value Then
            If dtrp("TIFR") <> 0 Then
                ' This is a count, not a time, so the two values are added numerically with no
                ' minute carry.
                totcalc = dtrs("IFR") + dtrp("TIFR")
                dttmaj.Rows(nr)("TIFR") = totcalc
            End If
        End If

        If Not dtrp("TITT") Is System.DBNull.Value Then
            If dtrp("TITT") <> 0 Then
                calcul_tps_carsep(totcalc, dtrs("ITT").ToString, dtrp("TITT").ToString, ".", "+")
                dttmaj.Rows(nr)("TITT") = CDbl(totcalc)
            End If
        End If

        If Not dtrp("T_ATT") Is System.DBNull.Value Then
            If dtrp("T_ATT") <> 0 Then
                totcalc = dtrs("ATTERRO") + dtrp("T_ATT")
                dttmaj.Rows(nr)("T_ATT") = totcalc
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reports each row error in each table of the dataset in its own message box. It is called
    ''' when the update in Button1_Click fails.
    ''' </summary>
    Private Sub FindErrors()
        If Me.Carnet_de_VolDataSet.HasErrors Then
            Dim table As DataTable
            For Each table In Me.Carnet_de_VolDataSet.Tables
                Dim dataError As DataRow
                If table.HasErrors Then
                    For Each dataError In table.Rows
                        If dataError.HasErrors Then
                            MsgBox(dataError.RowError.ToString, MsgBoxStyle.Exclamation)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recalculates and saves the running totals. Row 0 seeds the totals, and each later row adds
    ''' its own entries to those of the row above it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dttmaj As DataTable
        Dim dtrp, dtrs As DataRow
        Dim v_nbr As Integer
        Dim i As Integer

        ' Refresh paints the now-visible label before the blocking work below runs on the UI
        ' thread.
        Label1.Visible = True
        Me.Refresh()

        v_carnetlocal = PagecdvTableAdapter.MaxCarnet()

        dttmaj = Me.Carnet_de_VolDataSet.Pagecdv

        ' Reloads the table so the totals are computed from the database's current rows, in the
        ' order the adapter's query returns them.
        PagecdvTableAdapter.Fill(Me.Carnet_de_VolDataSet.Pagecdv)
        v_nbr = dttmaj.Rows.Count
        ' Row 0 is only read as the first predecessor; its totals are never recomputed.
        dtrp = dttmaj.Rows(0)
        Maz(dtrp)
        ' At least two rows must exist. If row 1 has no date and is not closed, nothing is
        ' computed or saved and the form stays open.
        If Not (dttmaj.Rows(1)("D_ATE") Is System.DBNull.Value And dttmaj.Rows(1)("CLOTURE") = False) Then
            For i = 1 To v_nbr - 1
                dtrs = dttmaj.Rows(i)
                Maz(dtrs)
                ' Sortie de la boucle (cloture atteinte)
                If dtrs("D_ATE") Is System.DBNull.Value And dtrs("CLOTURE") = False Then Exit For
                ' Because dtrs is row i, its totals are updated in place. Assigning it to dtrp
                ' makes the next row build on those fresh totals.
                calcul_total(dtrp, dtrs, dttmaj, i)
                dtrp = dtrs
            Next i
            Try
                ' Validate and EndEdit commit any pending edit from the bound controls before
                ' Update sends every changed row of the table.
                Me.Validate()
                Me.PagecdvBindingSource.EndEdit()
                PagecdvTableAdapter.Update(dttmaj)
                MsgBox("Totaux modifiés", MsgBoxStyle.Information)
            Catch ex As Exception
                MsgBox("Update failed")
                Call FindErrors()
            End Try
            ' The form closes whether the update succeeded or failed.
            Me.Close()
        End If

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loads the table when the form opens so the bound controls show data. Button1 reloads it
        ' again before computing.
        Me.PagecdvTableAdapter.Fill(Me.Carnet_de_VolDataSet.Pagecdv)

    End Sub

    ''' <summary>
    ''' Builds the form and then adjusts the current thread's culture. Later parsing and formatting
    ''' on that thread follow these settings.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Dim cltinst As CultureInfo = CultureInfo.InstalledUICulture
        ' A CultureInfo newly created from the installed culture's name is writable, so its
        ' separators and date pattern can be overridden below.
        Thread.CurrentThread.CurrentCulture = New CultureInfo(cltinst.ToString)
        ' The "." separator is what makes Format(..., "Fixed") and the later Split on "." agree in
        ' calcul_tps_carsep, and what lets CDbl in calcul_total read "4.15".
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"

    End Sub

End Class
