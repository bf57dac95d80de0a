<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.cmdElabora = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.opFile = New System.Windows.Forms.RadioButton
        Me.opDir = New System.Windows.Forms.RadioButton
        Me.edFile = New System.Windows.Forms.TextBox
        Me.edDir = New System.Windows.Forms.TextBox
        Me.cmdFile = New System.Windows.Forms.Button
        Me.cmdDir = New System.Windows.Forms.Button
        Me.lbStatus = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.edOdbc = New System.Windows.Forms.TextBox
        Me.edUser = New System.Windows.Forms.TextBox
        Me.edPwd = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdElabora
        '
        Me.cmdElabora.Location = New System.Drawing.Point(440, 169)
        Me.cmdElabora.Name = "cmdElabora"
        Me.cmdElabora.Size = New System.Drawing.Size(75, 23)
        Me.cmdElabora.TabIndex = 6
        Me.cmdElabora.Text = "Elabora"
        Me.cmdElabora.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(454, 78)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'opFile
        '
        Me.opFile.AutoSize = True
        Me.opFile.Checked = True
        Me.opFile.Location = New System.Drawing.Point(15, 84)
        Me.opFile.Name = "opFile"
        Me.opFile.Size = New System.Drawing.Size(77, 17)
        Me.opFile.TabIndex = 0
        Me.opFile.TabStop = True
        Me.opFile.Text = "File singolo"
        Me.opFile.UseVisualStyleBackColor = True
        '
        'opDir
        '
        Me.opDir.AutoSize = True
        Me.opDir.Location = New System.Drawing.Point(15, 111)
        Me.opDir.Name = "opDir"
        Me.opDir.Size = New System.Drawing.Size(149, 17)
        Me.opDir.TabIndex = 3
        Me.opDir.Text = "Tutti i report nella directory"
        Me.opDir.UseVisualStyleBackColor = True
        '
        'edFile
        '
        Me.edFile.Location = New System.Drawing.Point(168, 84)
        Me.edFile.Name = "edFile"
        Me.edFile.Size = New System.Drawing.Size(310, 20)
        Me.edFile.TabIndex = 1
        Me.edFile.Text = "c:\"
        '
        'edDir
        '
        Me.edDir.Enabled = False
        Me.edDir.Location = New System.Drawing.Point(168, 110)
        Me.edDir.Name = "edDir"
        Me.edDir.Size = New System.Drawing.Size(310, 20)
        Me.edDir.TabIndex = 4
        Me.edDir.Text = "c:\"
        '
        'cmdFile
        '
        Me.cmdFile.Location = New System.Drawing.Point(484, 84)
        Me.cmdFile.Name = "cmdFile"
        Me.cmdFile.Size = New System.Drawing.Size(31, 20)
        Me.cmdFile.TabIndex = 2
        Me.cmdFile.Text = "..."
        Me.cmdFile.UseVisualStyleBackColor = True
        '
        'cmdDir
        '
        Me.cmdDir.Enabled = False
        Me.cmdDir.Location = New System.Drawing.Point(484, 110)
        Me.cmdDir.Name = "cmdDir"
        Me.cmdDir.Size = New System.Drawing.Size(31, 20)
        Me.cmdDir.TabIndex = 5
        Me.cmdDir.Text = "..."
        Me.cmdDir.UseVisualStyleBackColor = True
        '
        'lbStatus
        '
        Me.lbStatus.AutoSize = True
        Me.lbStatus.Location = New System.Drawing.Point(15, 178)
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Size = New System.Drawing.Size(10, 13)
        Me.lbStatus.TabIndex = 8
        Me.lbStatus.Text = "."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 141)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "SQL Odbc / user / pwd"
        '
        'edOdbc
        '
        Me.edOdbc.Location = New System.Drawing.Point(168, 138)
        Me.edOdbc.Name = "edOdbc"
        Me.edOdbc.Size = New System.Drawing.Size(154, 20)
        Me.edOdbc.TabIndex = 10
        Me.edOdbc.Text = "PROVA"
        '
        'edUser
        '
        Me.edUser.Location = New System.Drawing.Point(328, 138)
        Me.edUser.Name = "edUser"
        Me.edUser.Size = New System.Drawing.Size(72, 20)
        Me.edUser.TabIndex = 11
        Me.edUser.Text = "sa"
        '
        'edPwd
        '
        Me.edPwd.Location = New System.Drawing.Point(406, 138)
        Me.edPwd.Name = "edPwd"
        Me.edPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.edPwd.Size = New System.Drawing.Size(72, 20)
        Me.edPwd.TabIndex = 12
        Me.edPwd.Text = ""
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 200)
        Me.Controls.Add(Me.edPwd)
        Me.Controls.Add(Me.edUser)
        Me.Controls.Add(Me.edOdbc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbStatus)
        Me.Controls.Add(Me.cmdDir)
        Me.Controls.Add(Me.cmdFile)
        Me.Controls.Add(Me.edDir)
        Me.Controls.Add(Me.edFile)
        Me.Controls.Add(Me.opDir)
        Me.Controls.Add(Me.opFile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdElabora)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "BusRptReplaceODBC"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdElabora As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents opFile As System.Windows.Forms.RadioButton
    Friend WithEvents opDir As System.Windows.Forms.RadioButton
    Friend WithEvents edFile As System.Windows.Forms.TextBox
    Friend WithEvents edDir As System.Windows.Forms.TextBox
    Friend WithEvents cmdFile As System.Windows.Forms.Button
    Friend WithEvents cmdDir As System.Windows.Forms.Button
    Friend WithEvents lbStatus As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents edOdbc As System.Windows.Forms.TextBox
    Friend WithEvents edUser As System.Windows.Forms.TextBox
    Friend WithEvents edPwd As System.Windows.Forms.TextBox

End Class
