' Lists the running processes of one user.
Public Class frmUserProcesses
    Inherits Form

    Private msModuleName As String = "frmUserProcesses"
    Friend WithEvents lstProcesses As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Sub New()
        Me.Size = New Size(450, 400)
        lstProcesses.Columns.Add("Name", 250)
        lstProcesses.Columns.Add("ID", 80)
        Me.Controls.Add(lstProcesses)
    End Sub

    ' Shows, in front of oOwner, the processes whose owner (DOMAIN\user) is sUserName.
    Public Sub LoadTheForm(ByVal sUserName As String, ByVal oOwner As Form)
        Try
            Me.Text = "Running Processes of " & sUserName
            lstProcesses.Items.Clear()
            For Each p In Process.GetProcesses
                Dim sOwner As String = GetUsernameFromProcessID(p.Id)
                ' A process counts when its owner equals the name or ends in "\" plus the name, so
                ' "alice" matches "alice" and "HOST\alice" but not "HOST\malice"; owners that come
                ' back "" are skipped.
                If sOwner <> "" AndAlso (sOwner = sUserName Or sOwner.EndsWith("\" & sUserName)) Then
                    lstProcesses.Items.Add(New ListViewItem({p.ProcessName, p.Id.ToString}))
                End If
            Next
            ' Show runs only while the form is hidden, so calling this again on an open form just
            ' refills the list under a new title.
            If Me.Visible = False Then Me.Show(oOwner)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadTheForm", ex.Message, Erl)
        End Try
    End Sub
End Class
