' Runs as the Excel add-in object, wiring itself to the host at startup and offering sheet and
' range helpers to the rest of the program. The constructor stores the factory in Globals, and
' Initialize fetches the Excel Application and publishes itself as Globals.SMSAddIn. It then
' builds the task pane and smart tag collections that the data-binding bracket and OnShutdown
' later use. The public helpers all work on whatever workbook and sheet are currently active:
' listing worksheets, resolving address pairs into ranges with an A1 fallback, counting the
' selection, and turning the last used column into a letter name. Closing any workbook sets the
' ribbon groups back to the login-only view.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports SMSManagerDll
Imports System.data
Imports System.Reflection.Missing
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0)>
<Global.System.Security.Permissions.PermissionSet(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
Public NotInheritable Class SMSAddIn
    Inherits Global.Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Created in InitializeControls and disposed in OnShutdown, so it is only usable between those
    ''' two calls.
    ''' </summary>
    Friend WithEvents CustomTaskPanes As Global.Microsoft.Office.Tools.CustomTaskPaneCollection
    Friend WithEvents VstoSmartTags As Global.Microsoft.Office.Tools.SmartTagCollection
    ''' <summary>
    ''' Declared WithEvents, so the SheetActivate and WorkbookBeforeClose handlers start receiving
    ''' events only once Initialize assigns this field.
    ''' </summary>
    Friend WithEvents Application As Excel.Application

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Excel.ApplicationFactory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        ' Stored here because InitializeControls later reads Globals.Factory to create both
        ' collections.
        Globals.Factory = factory
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Me.Application = Me.GetHostItem(Of Excel.Application)(GetType(Excel.Application), "Application")
        Globals.SMSAddIn = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        Me.InitializeCachedData()
        ' Must come before anything that touches CustomTaskPanes or VstoSmartTags;
        ' BeginInitialization, EndInitialization and OnShutdown all dereference them and would hit
        ' a null reference if this had not run.
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub FinishInitialization()
        Me.OnStartup()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub InitializeDataBindings()
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeCachedData()
        ' No data host means there is no cache to restore, so startup continues without filling
        ' cached members.
        If (Me.DataHost Is Nothing) Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub BindToData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Sub StartCaching(ByVal MemberName As String)
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub BeginInitialization()
        ' The add-in is opened first and its collections after it; EndInitialization closes them
        ' in the reverse order, so the calls stay properly nested.
        Me.BeginInit()
        Me.CustomTaskPanes.BeginInit()
        Me.VstoSmartTags.BeginInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub EndInitialization()
        Me.VstoSmartTags.EndInit()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeControls()
        Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
        Me.VstoSmartTags = Globals.Factory.CreateSmartTagCollection(Nothing, Nothing, "VstoSmartTags", "VstoSmartTags", Me)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeComponents()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub OnShutdown()
        ' The collections are disposed before the base shutdown runs, while the add-in they were
        ' created with is still alive.
        Me.VstoSmartTags.Dispose()
        Me.CustomTaskPanes.Dispose()
        MyBase.OnShutdown()
    End Sub

    Private Sub ThisAddIn_Startup() Handles Me.Startup
    End Sub

    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown

    End Sub
    ''' <summary>
    ''' Inserts a blank row at the top of the active sheet, pushing existing rows down, then writes
    ''' a line of text into the new A1.
    ''' </summary>
    Private Sub Test()
        Dim newSheet As Excel.Worksheet = Application.ActiveSheet


        Dim newCell As Excel.Range = newSheet.Range("A1")
        newCell.EntireRow.Insert(Excel.XlInsertShiftDirection.xlShiftDown)


        ' A fresh Range("A1") is taken after the insert so the text lands in the newly inserted
        ' top row.
        Dim anotherCell As Excel.Range = newSheet.Range("A1")
        anotherCell.Value2 = "This text was added by using code"
    End Sub
    ''' <summary>
    ''' Reads the Worksheets collection of the active workbook, so chart sheets are not listed, and
    ''' names come back in tab order.
    ''' </summary>
    Public Function ListSheets() As List(Of AvailableSheets)
        Dim resultList As New List(Of AvailableSheets)
        For Each i As Excel.Worksheet In Application.Worksheets
            resultList.Add(New AvailableSheets(i.Name))
        Next

        Return resultList


    End Function
    Private Sub Application_SheetActivate(ByVal Sh As Object) Handles Application.SheetActivate

    End Sub
    ''' <summary>
    ''' Builds the rectangle between two addresses on the active sheet, for example "B2" and "D5"
    ''' give B2:D5, and selects it. If either step throws, it selects A1 instead. If that also
    ''' fails, the function returns Nothing.
    ''' </summary>
    Public Function SelectRng(ByVal CellFrom As String, ByVal CellTo As String) As Excel.Range
        Try
            Dim objRng As Excel.Range = Application.Range(CellFrom, CellTo)
            objRng.Select()
            SelectRng = objRng
        Catch ex As Exception
            Try

                Dim objRng As Excel.Range = Application.Range("A1")
                objRng.Select()
                SelectRng = objRng
            Catch ex2 As Exception

            End Try
        End Try


    End Function
    ''' <summary>
    ''' Same lookup and A1 fallback as SelectRng, but it leaves the current selection untouched.
    ''' </summary>
    Public Function GetRng(ByVal CellFrom As String, ByVal CellTo As String) As Excel.Range
        Try
            Dim objRng As Excel.Range = Application.Range(CellFrom, CellTo)
            GetRng = objRng
        Catch ex As Exception
            Try

                Dim objRng As Excel.Range = Application.Range("A1")
                GetRng = objRng
            Catch ex2 As Exception

            End Try
        End Try


    End Function
    Public Function GetSelectedCellCount() As Integer
        ' Selection is late-bound, so for a cell selection this is the number of cells, for
        ' example 12 for B2:D5.
        GetSelectedCellCount = Application.Selection.Count
    End Function
    ''' <summary>
    ''' Runs for every workbook being closed and before the close is final, so the ribbon shows only
    ''' the login group even if the close is later cancelled.
    ''' </summary>
    Private Sub Application_WorkbookBeforeClose(ByVal Wb As Excel.Workbook, ByRef Cancel As Boolean) Handles Application.WorkbookBeforeClose
        Globals.Ribbons.Ribbon1.GrpLogin.Visible = True
        Globals.Ribbons.Ribbon1.GrpData.Visible = False
        Globals.Ribbons.Ribbon1.GrpSMS.Visible = False
    End Sub
    ''' <summary>
    ''' Shows three ways to find table edges on the active sheet. End(xlToRight) from A1 stops
    ''' before the first blank cell in row 1. SpecialCells(xlCellTypeLastCell) gives the
    ''' bottom-right corner of the used area. End(xlUp) from the bottom of column A and
    ''' End(xlToLeft) from the far end of row 1 find the last filled cells even when there are gaps.
    ''' </summary>
    Public Sub LastRowColumn()
        With Application
            'long variables to accomodate large table 
            Dim lRow As Long, lCol As Long

            'get the last column using first row 
            lCol = .Cells(1, "A").End(Excel.XlDirection.xlToRight).Column

            'using SpecialCells 
            Dim lastCell As Object = .Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)
            ' lastCell is typed Object, so this property read is resolved late-bound at run time.
            Dim lastCellColumn As Object = lastCell.Column

            'get last Row using Cells.End 
            lRow = .ActiveSheet.Cells(.Rows.Count, 1).End(Excel.XlDirection.xlUp).Row

            'get last column using cells.end 
            lCol = .ActiveSheet.Cells(1, .Columns.Count).End(Excel.XlDirection.xlToLeft).Column


        End With

    End Sub
    Public Function GetLastColumn() As Integer
        Try

            ' The last-cell lookup covers the whole used area of the active sheet, so its column
            ' is the rightmost column that has ever held content.
            GetLastColumn = Application.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Column

        Catch ex As Exception
            ' Any failure of the lookup is reported as column 0 rather than thrown.
            GetLastColumn = 0
        End Try

    End Function
    Public Function GetLastColumnName() As String
        ' GetLastColumn returns 0 when the lookup throws.
        Dim LastColumn As Integer = GetLastColumn()
        ' Columns 1 to 26 map straight to A to Z through their character codes, since 65 is "A".
        If LastColumn <= 26 Then ' where 26 reflects z
            GetLastColumnName = Chr(LastColumn + 64)
        Else ' handles aa through zz
            ' For two-letter names, 28 gives FirstLetter = 27 Mod 26 + 1 = 2 ("B") and a leading
            ' value of 27 \ 26 = 1 ("A"), so the result is "AB". Column 52 gives "AZ". This covers
            ' columns 27 to 702.
            Dim FirstLetter As Integer = (LastColumn - 1) Mod 26 + 1
            LastColumn = (LastColumn - 1) \ 26
            GetLastColumnName = Chr(64 + LastColumn) & Chr(64 + FirstLetter)
        End If
    End Function
    Public Function GetNextColumnName() As String
        ' Adds one to the last used column before naming it, so a last column of 26 (Z) gives 27,
        ' which becomes "AA".
        Dim LastColumn As Integer = GetLastColumn() + 1
        If LastColumn <= 26 Then ' where 26 reflects z
            GetNextColumnName = Chr(LastColumn + 64)
        Else ' handles aa through zz
            Dim FirstLetter As Integer = (LastColumn - 1) Mod 26 + 1
            LastColumn = (LastColumn - 1) \ 26
            GetNextColumnName = Chr(64 + LastColumn) & Chr(64 + FirstLetter)
        End If

    End Function

End Class
