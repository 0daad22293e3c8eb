<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Data = New System.Data.DataSet
        Me.DataTable1 = New System.Data.DataTable
        Me.DataColumn1 = New System.Data.DataColumn
        Me.DataColumn2 = New System.Data.DataColumn
        Me.DataColumn3 = New System.Data.DataColumn
        Me.DataColumn4 = New System.Data.DataColumn
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextDatalib = New System.Windows.Forms.TextBox
        Me.TextSystem = New System.Windows.Forms.TextBox
        Me.TextBoxRoute = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.LabelStatus = New System.Windows.Forms.Label
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.ButtonQuit = New System.Windows.Forms.Button
        Me.ButtonCode = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.Data, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Data
        '
        Me.Data.DataSetName = "NewDataSet"
        Me.Data.Tables.AddRange(New System.Data.DataTable() {Me.DataTable1})
        '
        'DataTable1
        '
        Me.DataTable1.Columns.AddRange(New System.Data.DataColumn() {Me.DataColumn1, Me.DataColumn2, Me.DataColumn3, Me.DataColumn4})
        Me.DataTable1.Constraints.AddRange(New System.Data.Constraint() {New System.Data.UniqueConstraint("Constraint1", New String() {"acct", "seq"}, True)})
        Me.DataTable1.PrimaryKey = New System.Data.DataColumn() {Me.DataColumn1, Me.DataColumn2}
        Me.DataTable1.TableName = "Tanks"
        '
        'DataColumn1
        '
        Me.DataColumn1.AllowDBNull = False
        Me.DataColumn1.ColumnName = "acct"
        '
        'DataColumn2
        '
        Me.DataColumn2.AllowDBNull = False
        Me.DataColumn2.ColumnName = "seq"
        '
        'DataColumn3
        '
        Me.DataColumn3.ColumnName = "lat"
        '
        'DataColumn4
        '
        Me.DataColumn4.ColumnName = "long"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(35, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "System"
        '
        'TextDatalib
        '
        Me.TextDatalib.Location = New System.Drawing.Point(98, 65)
        Me.TextDatalib.Name = "TextDatalib"
        Me.TextDatalib.Size = New System.Drawing.Size(100, 20)
        Me.TextDatalib.TabIndex = 1
        '
        'TextSystem
        '
        Me.TextSystem.Location = New System.Drawing.Point(98, 39)
        Me.TextSystem.Name = "TextSystem"
        Me.TextSystem.Size = New System.Drawing.Size(246, 20)
        Me.TextSystem.TabIndex = 0
        '
        'TextBoxRoute
        '
        Me.TextBoxRoute.Location = New System.Drawing.Point(98, 95)
        Me.TextBoxRoute.MaxLength = 3
        Me.TextBoxRoute.Name = "TextBoxRoute"
        Me.TextBoxRoute.Size = New System.Drawing.Size(64, 20)
        Me.TextBoxRoute.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(35, 98)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Route"
        '
        'LabelStatus
        '
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.Location = New System.Drawing.Point(22, 232)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(39, 13)
        Me.LabelStatus.TabIndex = 19
        Me.LabelStatus.Text = "Label5"
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(15, 206)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(379, 23)
        Me.ProgressBar.TabIndex = 16
        '
        'ButtonQuit
        '
        Me.ButtonQuit.Location = New System.Drawing.Point(510, 220)
        Me.ButtonQuit.Name = "ButtonQuit"
        Me.ButtonQuit.Size = New System.Drawing.Size(75, 23)
        Me.ButtonQuit.TabIndex = 5
        Me.ButtonQuit.Text = "Quit"
        Me.ButtonQuit.UseVisualStyleBackColor = True
        '
        'ButtonCode
        '
        Me.ButtonCode.Location = New System.Drawing.Point(429, 220)
        Me.ButtonCode.Name = "ButtonCode"
        Me.ButtonCode.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCode.TabIndex = 4
        Me.ButtonCode.Text = "Code"
        Me.ButtonCode.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(35, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 13)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Datalib"
        '
        'Form1
        '
        Me.AcceptButton = Me.ButtonCode
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(603, 266)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextDatalib)
        Me.Controls.Add(Me.TextSystem)
        Me.Controls.Add(Me.TextBoxRoute)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.ButtonQuit)
        Me.Controls.Add(Me.ButtonCode)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "AldeRia Geocoder"
        CType(Me.Data, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataTable1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Data As System.Data.DataSet
    Friend WithEvents DataTable1 As System.Data.DataTable
    Friend WithEvents DataColumn1 As System.Data.DataColumn
    Friend WithEvents DataColumn2 As System.Data.DataColumn
    Friend WithEvents DataColumn3 As System.Data.DataColumn
    Friend WithEvents DataColumn4 As System.Data.DataColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextDatalib As System.Windows.Forms.TextBox
    Friend WithEvents TextSystem As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxRoute As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonQuit As System.Windows.Forms.Button
    Friend WithEvents ButtonCode As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
