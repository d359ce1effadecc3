''' <summary>
''' When the floating window closes, moves its content back into a new tab in the docked graph
''' containers. It finds the first child control that is a data grid, XY chart or image form and
''' picks a matching tab title. Then, for every tab control of frmContainer's TabCtrlGraphs type
''' inside any frmContainer in frmControl.pnlContainers, it adds a tab and reparents that child into
''' it. With no matching child, an empty new Control is moved into a tab titled "New tab".
''' </summary>
Public Class frmFloatingWindow


    Private Sub frmFloatingWindow_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub frmFloatingWindow_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            Dim currentContainer As New Windows.Forms.Control
            Dim grapPageTitle As String = "New tab"

            For Each c As Control In Me.Controls
                If c.GetType = frmDataGrid.GetType Then
                    currentContainer = c
                    grapPageTitle = "Data grid"
                    Exit For
                ElseIf c.GetType = frmXYChart.GetType Then
                    currentContainer = c
                    grapPageTitle = "XY graph"
                    Exit For
                ElseIf c.GetType = frmImage.GetType Then
                    currentContainer = c
                    grapPageTitle = "Image"
                    Exit For
                End If
            Next

            ' A control can have only one parent, so if several tab controls match, the child ends
            ' up in the last one visited, and the earlier tabs stay empty.
            For Each form As Windows.Forms.Control In frmControl.pnlContainers.Controls
                If form.GetType = frmContainer.GetType Then
                    For Each item As Windows.Forms.Control In form.controls
                        If item.GetType = frmContainer.TabCtrlGraphs.GetType Then
                            Dim frmName As String = item.Parent.Text
                            Dim tabCtrl As Windows.Forms.TabControl = item
                            tabCtrl.TabPages.Add(grapPageTitle)
                            ' Count - 1 is the page just added by TabPages.Add.
                            currentContainer.Parent = tabCtrl.TabPages(tabCtrl.TabPages.Count - 1)
                        End If
                    Next
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
