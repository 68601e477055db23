Imports System.IO

Module modListView
    Private msModuleName As String = "modListView"

    ''' <summary>
    ''' Sorts the list by the column; a second click on the same column reverses the order.
    ''' bDescending: the first sort of a column is descending.
    ''' </summary>
    Public Sub SortMyListViewByColumn(ByVal oList As ListView, ByVal iColumn As Integer, ByVal bDescending As Boolean)
        Try
            Dim oSorter As ListViewColumnSorter = TryCast(oList.ListViewItemSorter, ListViewColumnSorter)
            If oSorter IsNot Nothing AndAlso oSorter.iColumn = iColumn Then
                oSorter.bDescending = Not oSorter.bDescending
            Else
                oSorter = New ListViewColumnSorter With {.iColumn = iColumn, .bDescending = bDescending}
            End If
            oList.ListViewItemSorter = oSorter
            oList.Sort()
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SortMyListViewByColumn", ex.Message, Erl())
        End Try
    End Sub

    ' Saves the list's columns and rows to sPath as DataSet XML, in a table named sName.
    Public Function ListViewToXML(ByVal oList As ListView, ByVal sPath As String, ByVal sName As String) As Boolean
        ListViewToXML = False
        Try
            Dim dt As New DataTable(sName)
            For Each oColumn As ColumnHeader In oList.Columns
                dt.Columns.Add(oColumn.Text)
            Next
            For Each oItem As ListViewItem In oList.Items
                Dim oRow As DataRow = dt.NewRow()
                For i As Integer = 0 To Math.Min(oItem.SubItems.Count, dt.Columns.Count) - 1
                    oRow(i) = oItem.SubItems(i).Text
                Next
                dt.Rows.Add(oRow)
            Next
            Dim ds As New DataSet()
            ds.Tables.Add(dt)
            ds.WriteXml(sPath, XmlWriteMode.WriteSchema)
            ListViewToXML = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ListViewToXML", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' Loads the rows that ListViewToXML saved into the list. bClearList empties the list first;
    ''' bKeepSelection selects again the rows that were selected.
    ''' </summary>
    Public Function XMLToListView(ByVal oList As ListView, ByVal sPath As String, ByVal bClearList As Boolean, ByVal bKeepSelection As Boolean) As Boolean
        XMLToListView = False
        Try
            If File.Exists(sPath) = False Then Exit Function
            Dim ds As New DataSet
            ds.ReadXml(sPath)
            Dim oRemember As New ListViewRemember_class(oList)
            If bClearList Then oList.Items.Clear()
            For Each oRow As DataRow In ds.Tables(0).Rows
                Dim oItem As New ListViewItem(oRow(0).ToString)
                For i As Integer = 1 To ds.Tables(0).Columns.Count - 1
                    oItem.SubItems.Add(oRow(i).ToString)
                Next
                oList.Items.Add(oItem)
            Next
            If bKeepSelection Then oRemember.ReselectOriginal()
            XMLToListView = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "XMLToListView", ex.Message, Erl())
        End Try
    End Function
End Module

' Remembers which rows of a list are selected, to select them again once the list is reloaded.
Public Class ListViewRemember_class
    Private ReadOnly mList As ListView
    Private ReadOnly msSelected As New List(Of String)

    Sub New(ByVal oList As ListView)
        mList = oList
        For Each oItem As ListViewItem In oList.SelectedItems
            msSelected.Add(RowText(oItem))
        Next
    End Sub

    ' Selects the rows that read as a selected row did, all columns alike.
    Sub ReselectOriginal()
        For Each oItem As ListViewItem In mList.Items
            oItem.Selected = msSelected.Contains(RowText(oItem))
        Next
    End Sub

    Private Shared Function RowText(ByVal oItem As ListViewItem) As String
        Return String.Join(vbTab, oItem.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
    End Function
End Class

' Orders a list's rows by one column, as numbers where both cells are numbers.
Friend Class ListViewColumnSorter
    Implements IComparer

    Public iColumn As Integer
    Public bDescending As Boolean

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim sX As String = CellText(x), sY As String = CellText(y)
        Dim iResult As Integer
        If IsNumeric(sX) AndAlso IsNumeric(sY) Then
            iResult = CDbl(sX).CompareTo(CDbl(sY))
        Else
            iResult = String.Compare(sX, sY, StringComparison.CurrentCultureIgnoreCase)
        End If
        Return If(bDescending, -iResult, iResult)
    End Function

    Private Function CellText(ByVal oItem As ListViewItem) As String
        Return If(iColumn < oItem.SubItems.Count, oItem.SubItems(iColumn).Text, "")
    End Function
End Class
