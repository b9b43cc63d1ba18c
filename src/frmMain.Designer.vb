<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btClose = New System.Windows.Forms.Button()
        Me.cbList = New System.Windows.Forms.ComboBox()
        Me.btProceed = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(12, 91)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(75, 23)
        Me.btClose.TabIndex = 0
        Me.btClose.Text = "Close"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'cbList
        '
        Me.cbList.FormattingEnabled = True
        Me.cbList.Location = New System.Drawing.Point(12, 37)
        Me.cbList.Name = "cbList"
        Me.cbList.Size = New System.Drawing.Size(246, 20)
        Me.cbList.TabIndex = 1
        '
        'btProceed
        '
        Me.btProceed.Location = New System.Drawing.Point(183, 91)
        Me.btProceed.Name = "btProceed"
        Me.btProceed.Size = New System.Drawing.Size(75, 23)
        Me.btProceed.TabIndex = 2
        Me.btProceed.Text = "Proceed ..."
        Me.btProceed.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 132)
        Me.Controls.Add(Me.btProceed)
        Me.Controls.Add(Me.cbList)
        Me.Controls.Add(Me.btClose)
        Me.Name = "frmMain"
        Me.Text = "DBConfigTester"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents cbList As System.Windows.Forms.ComboBox
    Friend WithEvents btProceed As System.Windows.Forms.Button

End Class
