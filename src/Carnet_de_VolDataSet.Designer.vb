Option Strict On
Option Explicit On

Imports Mono.Data.Sqlite

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
 Global.System.ComponentModel.ToolboxItem(True)> _
Partial Public Class Carnet_de_VolDataSet
    Inherits Global.System.Data.DataSet

    Private tablePagecdv As PagecdvDataTable

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New()
        Me.DataSetName = "Carnet_de_VolDataSet"
        Me.tablePagecdv = New PagecdvDataTable()
        MyBase.Tables.Add(Me.tablePagecdv)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public ReadOnly Property Pagecdv() As PagecdvDataTable
        Get
            Return Me.tablePagecdv
        End Get
    End Property

    '''<summary>
    '''Represents the strongly named DataTable class. Its columns come from the table adapter's Fill.
    '''</summary>
    Partial Public Class PagecdvDataTable
        Inherits Global.System.Data.DataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Sub New()
            MyBase.New("Pagecdv")
        End Sub
    End Class
End Class

Namespace Carnet_de_VolDataSetTableAdapters

    '''<summary>
    '''Represents the connection and commands used to retrieve and save data.
    '''</summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
     Global.System.ComponentModel.ToolboxItem(True)> _
    Partial Public Class PagecdvTableAdapter
        Inherits Global.System.ComponentModel.Component

        Private _adapter As SqliteDataAdapter

        Private _clearBeforeFill As Boolean

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private ReadOnly Property Adapter() As SqliteDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me._adapter = New SqliteDataAdapter("SELECT * FROM Pagecdv ORDER BY N_PAGE", New SqliteConnection(Global.Maj_Totaux.My.Settings.Carnet_de_VolConnectionString))
                    'Each changed page is saved matched on its key alone.
                    Dim builder As New SqliteCommandBuilder(Me._adapter)
                    builder.ConflictOption = Global.System.Data.ConflictOption.OverwriteChanges
                End If
                Return Me._adapter
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Property ClearBeforeFill() As Boolean
            Get
                Return Me._clearBeforeFill
            End Get
            Set
                Me._clearBeforeFill = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overridable Function Fill(ByVal dataTable As Carnet_de_VolDataSet.PagecdvDataTable) As Integer
            If (Me.ClearBeforeFill = True) Then
                dataTable.Clear()
            End If
            Return Me.Adapter.Fill(dataTable)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overridable Function Update(ByVal dataTable As Carnet_de_VolDataSet.PagecdvDataTable) As Integer
            Return Me.Adapter.Update(dataTable)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overridable Function MaxCarnet() As Global.System.Nullable(Of Integer)
            Dim command As New SqliteCommand("SELECT MAX(N_CARNET) FROM Pagecdv", Me.Adapter.SelectCommand.Connection)
            command.Connection.Open()
            Try
                Dim returnValue As Object = command.ExecuteScalar()
                If ((returnValue Is Nothing) OrElse (returnValue.GetType Is GetType(Global.System.DBNull))) Then
                    Return New Global.System.Nullable(Of Integer)()
                Else
                    Return New Global.System.Nullable(Of Integer)(CType(returnValue, Integer))
                End If
            Finally
                command.Connection.Close()
            End Try
        End Function
    End Class
End Namespace
