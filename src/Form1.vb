' Rebinds the data sources of Crystal Reports .rpt files to an ODBC data source and saves each
' file over itself. The user picks either a single file or a directory, with opFile_CheckedChanged
' enabling only the matching controls and cmdFile_Click or cmdDir_Click filling them from dialogs.
' cmdElabora_Click checks the inputs, builds the list of paths, asks for confirmation and calls
' AggiornaRpt for each writable file. AggiornaRpt loads one report, applies the same connection to
' every table of the report and its subreports, verifies the database and saves.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class Form1

    Private Sub cmdElabora_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdElabora.Click
        ' Prepara array
        Dim nomefile() As String = Nothing

        ' SU opFile
        Try
            If opFile.Checked = True Then
                ' The text is uppercased before the extension check, so the check ignores case.
                ' For example, "c:\a\x.rpt" becomes "C:\A\X.RPT" and passes.
                edFile.Text = edFile.Text.Trim.ToUpper
                If edFile.Text.EndsWith(".RPT") = False Then
                    MessageBox.Show("Selezionare il file .RPT da elaborare", "Messaggio da BusRptReplaceODBC", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' Paths joined with '+' are each processed. A single path with no '+' gives a
                ' one-element array.
                nomefile = edFile.Text.Split("+"c)
            Else
                edDir.Text = edDir.Text.Trim.ToUpper
                If edDir.Text = "" Then
                    MessageBox.Show("Selezionare la directory da elaborare", "Messaggio da BusRptReplaceODBC", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' Only the top folder is searched, not its subfolders. A missing folder throws
                ' into the outer Catch. An empty folder gives an empty array, so nothing is
                ' processed but completion is still reported.
                nomefile = System.IO.Directory.GetFiles(edDir.Text, "*.rpt")
            End If

            ' The ODBC name is required. User and password are passed untrimmed and may be empty.
            edOdbc.Text = edOdbc.Text.Trim.ToUpper
            If edOdbc.Text = "" Then
                MessageBox.Show("Indicare il nome della sorgente dati ODBC di tipo SQL Server", "Messaggio da BusRptReplaceODBC", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Button2 makes No the default, so pressing Enter cancels.
            If MessageBox.Show("Procedere con l'elaborazione?" & vbCrLf & "(Si consiglia un BackUp del file prima di procedere)", "Messaggio da BusRptReplaceODBC", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            ' Loop per ogni nome file
            Dim tmp As String
            Dim fi As System.IO.FileInfo
            Cursor.Current = Cursors.WaitCursor
            For Each tmp In nomefile
                Me.lbStatus.Text = tmp

                ' Controlla se RO
                fi = New System.IO.FileInfo(tmp)
                ' Read-only files are skipped with a message, since AggiornaRpt overwrites the
                ' file in place.
                If fi.IsReadOnly = True Then
                    MessageBox.Show("Il file '" & tmp & "' è in sola lettura. Verrà scartato.", "Messaggio da BusRptReplaceODBC", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue For
                End If


                ' Errors for one file are shown inside AggiornaRpt and do not stop the loop over
                ' the remaining files.
                AggiornaRpt(tmp, Me.edOdbc.Text, Me.edUser.Text, Me.edPwd.Text)

            Next tmp
            Cursor.Current = Cursors.Default
            Me.lbStatus.Text = "."
            MessageBox.Show("Elaborazione completata", "Messaggio da BusRptReplaceODBC", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch exc As Exception
            ' Reached for failures outside AggiornaRpt, such as listing the directory. Any files
            ' not yet handled are not processed.
            Cursor.Current = Cursors.Default
            MessageBox.Show(exc.ToString, "Messaggio da BusRptReplaceODBC", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites one report's logon info and saves it to the same path. Any exception is reported
    ''' here with a message box instead of being passed to the caller.
    ''' </summary>
    Private Function AggiornaRpt(ByVal strFile As String, ByVal strOdbc As String, ByVal strUser As String, ByVal strPwd As String) As Boolean
        Dim bSalvato As Boolean = False
        Dim rpt As ReportDocument = Nothing

        Try
            rpt = New ReportDocument
            rpt.Load(strFile)

            ' Crea la connessione
            Dim crci As ConnectionInfo
            crci = New ConnectionInfo
            ' A single ConnectionInfo object is handed to every table of the report and its
            ' subreports, so they all get the same server, user and password.
            crci.Type = ConnectionInfoType.CRQE
            crci.AllowCustomConnection = False
            crci.ServerName = strOdbc
            crci.DatabaseName = ""
            crci.UserID = strUser
            crci.Password = strPwd

            ' Aggiorno le sorgenti dati, sul report e tutti i subreports
            For Each table As CrystalDecisions.CrystalReports.Engine.Table In rpt.Database.Tables
                ' refresh report options
                Dim logonInfo As TableLogOnInfo = table.LogOnInfo
                logonInfo.ConnectionInfo = crci
                logonInfo.ConnectionInfo.DatabaseName = ""
                table.ApplyLogOnInfo(logonInfo)
            Next table

            ' Subreport tables are not part of rpt.Database.Tables, so each subreport's database
            ' is walked on its own.
            For i As Integer = 0 To rpt.Subreports.Count - 1
                For Each table As CrystalDecisions.CrystalReports.Engine.Table In rpt.Subreports(i).Database.Tables
                    ' refresh report options
                    Dim logonInfo As TableLogOnInfo = table.LogOnInfo
                    logonInfo.ConnectionInfo = crci
                    logonInfo.ConnectionInfo.DatabaseName = ""
                    table.ApplyLogOnInfo(logonInfo)
                Next table
            Next

            ' Fine aggiornamento. Salvo il report, chiudo e libero le risorse
            bSalvato = True
            rpt.VerifyDatabase()
            rpt.SaveAs(strFile)
            rpt.Close()
            rpt.Dispose()
            ' Clearing rpt keeps the Finally block from closing and disposing it a second time.
            rpt = Nothing

        Catch exc As Exception
            Dim strErr As String = exc.ToString
            If bSalvato = True Then
                strErr = "L'aggiornamento delle sorgenti dati ODBC sul report è avvenuta correttamente," & vbCrLf & "ma si è verificato un errore in fase di 'Verifica database'. " & _
                    vbCrLf & "Il report non è stato aggiornato." & _
                    vbCrLf & "Aprire il report con crystal report, eseguire il 'verifica database', salvare il report e rilancaire questa procedura" & _
                    vbCrLf & "Errore:" & vbCrLf & strErr
            End If
            MessageBox.Show(strErr, "Messaggio da BusRptReplaceODBC", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Se il report non è stato salvato, chiudo e libero comunque le risorse
            If rpt IsNot Nothing Then
                ' After a failure the report is released without saving, so the file on disk keeps
                ' its previous contents.
                rpt.Close()
                rpt.Dispose()
            End If
        End Try

    End Function

    Private Sub opFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opFile.CheckedChanged
        ' Exactly one pair of controls, file or directory, is enabled at a time, matching the
        ' branch taken in cmdElabora_Click.
        If opFile.Checked = True Then
            cmdFile.Enabled = True
            edFile.Enabled = True
            cmdDir.Enabled = False
            edDir.Enabled = False
        Else
            cmdFile.Enabled = False
            edFile.Enabled = False
            cmdDir.Enabled = True
            edDir.Enabled = True
        End If
    End Sub

    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        Dim op As New OpenFileDialog
        op.InitialDirectory = "C:\"
        ' Only one file can be picked here, so a '+'-joined list must be typed into edFile by
        ' hand.
        op.Multiselect = False
        op.ShowHelp = False
        If op.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.edFile.Text = op.FileName
        End If
    End Sub

    Private Sub cmdDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDir.Click
        Dim op As New FolderBrowserDialog
        ' The browser starts at the drive root, and the chosen path replaces edDir only when the
        ' dialog returns OK.
        op.SelectedPath = "C:\"
        If op.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.edDir.Text = op.SelectedPath
        End If
    End Sub

End Class
