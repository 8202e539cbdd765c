' Lets the user open an XML file, flattens its elements into an ID/PID table shown as a tree, and
' collects the text of Error and ErrorRegx elements into a separate grid. addNode walks the
' document recursively, sharing one running ID counter by reference so tree rows get consecutive
' keys. btnOpen rebuilds both tables before each walk. Clicking an error row focuses the tree node
' at the visible index stored with that error.
Imports System.Xml
Public Class frmFehler
    Private dtTree As New DataTable
    Private dtError As DataTable

    Sub New()
        InitializeComponent()
    End Sub
    Private Sub addNode(ByRef ID As Int64, ByVal PID As Int64, ByVal xNode As XmlNode)
        Try
            For Each x As XmlNode In xNode.ChildNodes
                ID += 1
                If x.HasChildNodes Then
                    Dim row As DataRow = dtTree.NewRow
                    ' Error elements get no tree row; stepping ID back lets the next element reuse
                    ' the number.
                    If x.Name <> "Error" And x.Name <> "ErrorRegx" Then
                        row("ID") = ID
                        row("PID") = PID
                        row("Name") = x.Name
                        ' A parent whose last child is an Error element is flagged in its name.
                        If x.LastChild.Name.StartsWith("Error") Then
                            row("Name") = x.Name & " - #FEHLER"
                        End If
                        dtTree.Rows.Add(row)
                    Else
                        ID -= 1
                    End If
                    ' The current ID serves as both counter and parent key, so children attach to
                    ' the row just added.
                    addNode(ID, ID, x)
                Else
                    Dim row As DataRow = dtTree.NewRow
                    ' For text under an Error element, the stored ID is PID - 1, one below the
                    ' last tree ID assigned before that Error element.
                    If xNode.Name = "Error" Or xNode.Name = "ErrorRegx" Then
                        ID -= 1
                        row = dtError.NewRow
                        row("ID") = PID - 1
                        row("Error") = x.InnerText
                        dtError.Rows.Add(row)
                    Else
                        row("ID") = ID
                        row("PID") = PID
                        row("Name") = x.Name
                        If xNode.LastChild.Name.StartsWith("Error") Then
                            row("Name") = "#FEHLER"
                        End If
                        row("Inhalt") = x.InnerText
                        dtTree.Rows.Add(row)
                    End If

                End If
            Next
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub

    Private Sub btnClose_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnClose.ItemClick
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub gvError_RowClick(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowClickEventArgs) Handles gvError.RowClick
        Try
            ' The stored error ID is treated as a visible index, which depends on the tree being
            ' fully expanded.
            Dim ID As Int64 = gvError.GetRowCellValue(e.RowHandle, gcolID)
            tlXML.SetFocusedNode(tlXML.GetNodeByVisibleIndex(ID))
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try

    End Sub

    Private Sub btnOpen_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnOpen.ItemClick
        Try
            Dim ofd As New OpenFileDialog
            ofd.Filter = "XML-Datei|*.xml"
            ofd.InitialDirectory = Ausgabepfad
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim oxdoc As New XmlDocument
                oxdoc.Load(ofd.FileName)
                ' Both tables are replaced on every open, so no rows carry over between files.
                dtError = New DataTable
                dtError.Columns.Add("ID")
                dtError.Columns.Add("Error")
                tlXML.ParentFieldName = "PID"
                tlXML.KeyFieldName = "ID"
                dtTree = New DataTable
                dtTree.Columns.Add("ID")
                dtTree.Columns.Add("PID")
                dtTree.Columns.Add("Name")
                dtTree.Columns.Add("Inhalt")

                ' The counter starts at 0, so the first child gets ID 1; the root element gets no
                ' row, and its children have PID 0.
                addNode(0, 0, oxdoc.DocumentElement)
                tlXML.DataSource = dtTree
                tlXML.ExpandAll()
                gcError.DataSource = dtError
                gvError.ExpandAllGroups()
            End If
        Catch ex As Exception
            WriteErrLog(ex, "", "\error", "errorlog.txt", False)
        End Try
    End Sub
End Class
