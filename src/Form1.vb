''' <summary>
''' Patches Xfire's game list file for one game ID. On load it finds the install folder from the
''' registry and checks that xfire_games.ini is there. It then ticks two boxes from the current
''' LauncherExe and InGameRenderer values in section "4178_1". The patch button writes the chosen
''' executable and renderer into both the "_1" and "_2" sections and then shows a restart button.
''' Restart kills each running process named by XfireEXEp, waits for it to exit, starts the
''' executable again and puts back the message saved in defMsg at load.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Field initializers run before Form1_Load, so all four paths below are built from this value;
    ''' an empty result is what Form1_Load treats as Xfire not being installed.
    ''' </summary>
    Dim XfirePath As String = Reg.Read("SOFTWARE\Xfire", "", "HKEY_LOCAL_MACHINE")
    Dim XfireEXEp As String = "xfire"
    Dim XfireEXE As String = XfirePath & "\" & XfireEXEp & ".exe"
    Dim XfireINI As String = XfirePath & "\xfire_games.ini"
    Dim XfireID As String = "4178"
    Dim defMsg As String = String.Empty

    Private Sub Form1_Load(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
            Handles MyBase.Load
        If XfirePath = "" Then
            txtXfirePath.Enabled = True
            txtXfirePath.Text = "Xfire Not Found"
            lblMsg.Text = "Xfire must be installed before using this patcher."
        Else
            txtXfirePath.Text = XfirePath

            If IO.File.Exists(XfireINI) Then
                chkRGInstalled.Enabled = True
                chkDX9Installed.Enabled = True
                btnRunPatch.Enabled = True

                ' INI.Read returns "" for a missing section or key, so the box stays unticked
                ' unless the value matches exactly.
                If INI.Read(XfireINI, XfireID & "_1", _
                            "LauncherExe") = "game2.exe" Then
                    chkRGInstalled.Checked = True
                End If
                If INI.Read(XfireINI, XfireID & "_1", _
                            "InGameRenderer") = "D3D9" Then
                    chkDX9Installed.Checked = True
                End If

                lblMsg.Text = "Xfire found! Prepared to patch on demand."
            Else
                lblMsg.Text = "Xfire found, unable to patch (missing xfire_games.ini)"
            End If
            ' Saved only when the install folder was found; btnRestartXfire_Click restores this
            ' text after a restart.
            defMsg = lblMsg.Text
        End If
    End Sub
    Private Sub btnRunPatch_Click(ByVal sender As System.Object,
                                  ByVal e As System.EventArgs) _
            Handles btnRunPatch.Click
        btnRestartXfire.Enabled = False
        btnRestartXfire.Visible = False
        lblMsg.Text = "Patching..."

        Dim game As String = "game.exe"
        Dim [lib] As String = "D3D8"

        pbPatch.Value = 0
        Dim pbInc As Integer
        Dim pbDivider As Integer = 5

        ' Five writes each add one step, so with a Maximum of 100 each step is 20 and the bar ends
        ' at 100.
        pbInc = Math.Round(pbPatch.Maximum / pbDivider, 0)

        If chkRGInstalled.Checked Then
            game = "game2.exe"
        End If
        If chkDX9Installed.Checked Then
            [lib] = "D3D9"
        End If

        ' Checked again here because the file may have been removed after the form loaded.
        If IO.File.Exists(XfireINI) Then
            pbPatch.Value += pbInc
            INI.Write(XfireINI, XfireID & "_1", "LauncherExe", game)
            pbPatch.Value += pbInc
            INI.Write(XfireINI, XfireID & "_1", "InGameRenderer", [lib])
            pbPatch.Value += pbInc
            INI.Write(XfireINI, XfireID & "_2", "LauncherExe", game)
            pbPatch.Value += pbInc
            INI.Write(XfireINI, XfireID & "_2", "InGameRenderer", [lib])
            pbPatch.Value += pbInc

            Me.lblMsg.Text = "Patch operation completed! Restart Xfire for changes to take effect."
            btnRestartXfire.Enabled = True
            btnRestartXfire.Visible = True
        Else
            Me.lblMsg.Text = "Patch Failed (xfire_games.ini not found)"
        End If
    End Sub

    Private Sub btnRestartXfire_Click(ByVal sender As System.Object,
                                      ByVal e As System.EventArgs) _
            Handles btnRestartXfire.Click
        Me.lblMsg.Text = "Restarting Xfire..."

        ' Process names carry no ".exe", which is why the bare name is kept apart from XfireEXE.
        Dim XfireProcs As Process() = Process.GetProcessesByName(XfireEXEp)
        For Each XProc As Process In XfireProcs
            XProc.Kill()
            ' Waiting makes sure every old instance has exited before the new one is started from
            ' XfireEXE.
            XProc.WaitForExit()
        Next
        Shell(XfireEXE, AppWinStyle.NormalFocus)

        Me.lblMsg.Text = "Restarted."
        btnRestartXfire.Enabled = False
        btnRestartXfire.Visible = False
        lblMsg.Text = defMsg

    End Sub
End Class
