' Writes progress rows into the main form's information list view, each row keyed by its message
' and carrying a status column. The same call switches the main form's cursor to a wait cursor
' while work runs, or back to an arrow when asked to close.
Partial Public Class Form_InformationPanelSmall

    Public Function InfoMiniPanel(ByVal Message As String, _
                                  ByVal Status As String, _
                                  ByVal clear As Boolean, _
                                  ByVal close As Boolean, _
                                  ByVal Update As Boolean, _
                                  ByVal SleepBeforeClose As Boolean, _
                                  ByVal ShowOnlyOnSLOWSFTPConnections As Boolean) As Integer

      ' Closing takes priority over every other flag: the cursor is restored and no row is
      ' written.
      If close = True Then
        Form_CaltaTor.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Close()
        Return -1
      End If

      Form_CaltaTor.Cursor = System.Windows.Forms.Cursors.WaitCursor

      If clear = True Then
        Form_CaltaTor.InfoPanelMainScreenListView.Items.Clear()
      End If

      If Trim(Message) = String.Empty Then
        Return -1
      End If

      ' Check if Name of Object (Message) exists in ListView
      Dim FoundItemArray() As ListViewItem = Me.InfoPanelSmallListView.Items.Find(Message, True)
      FoundItemArray = Form_CaltaTor.InfoPanelMainScreenListView.Items.Find(Message, True)

      ' Only the first match's status changes; without Update, a repeated message appends a
      ' duplicate row.
      If Update = True And FoundItemArray.Length > 0 Then
        FoundItemArray(0).SubItems.Item(1).Text = Status
      Else
        Dim NewListViewItem As ListViewItem = Form_CaltaTor.InfoPanelMainScreenListView.Items.Add(Message)
        ' Items.Find searches by Name, so this key lets later calls find the row.
        NewListViewItem.Name = Message
        NewListViewItem.SubItems.Add(Status)
      End If

      Form_CaltaTor.InfoPanelMainScreenListView.Refresh()

      Return -1
    End Function

End Class
