<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RPikpolleg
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
        Me.Run = New System.Windows.Forms.Button()
        Me.NextP = New System.Windows.Forms.Button()
        Me.PrevP = New System.Windows.Forms.Button()
        Me.SaveG = New System.Windows.Forms.Button()
        Me.PrintG = New System.Windows.Forms.Button()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Run
        '
        Me.Run.Location = New System.Drawing.Point(5, 20)
        Me.Run.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Run.Name = "Run"
        Me.Run.Size = New System.Drawing.Size(125, 34)
        Me.Run.TabIndex = 0
        Me.Run.Text = "Run"
        Me.Run.UseVisualStyleBackColor = True
        '
        'NextP
        '
        Me.NextP.Location = New System.Drawing.Point(5, 63)
        Me.NextP.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.NextP.Name = "NextP"
        Me.NextP.Size = New System.Drawing.Size(125, 34)
        Me.NextP.TabIndex = 1
        Me.NextP.Text = "NextP"
        Me.NextP.UseVisualStyleBackColor = True
        '
        'PrevP
        '
        Me.PrevP.Location = New System.Drawing.Point(5, 108)
        Me.PrevP.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.PrevP.Name = "PrevP"
        Me.PrevP.Size = New System.Drawing.Size(125, 38)
        Me.PrevP.TabIndex = 2
        Me.PrevP.Text = "PrevP"
        Me.PrevP.UseVisualStyleBackColor = True
        '
        'SaveG
        '
        Me.SaveG.Location = New System.Drawing.Point(3, 154)
        Me.SaveG.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.SaveG.Name = "SaveG"
        Me.SaveG.Size = New System.Drawing.Size(127, 39)
        Me.SaveG.TabIndex = 3
        Me.SaveG.Text = "SaveG"
        Me.SaveG.UseVisualStyleBackColor = True
        '
        'PrintG
        '
        Me.PrintG.Location = New System.Drawing.Point(5, 204)
        Me.PrintG.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.PrintG.Name = "PrintG"
        Me.PrintG.Size = New System.Drawing.Size(125, 34)
        Me.PrintG.TabIndex = 5
        Me.PrintG.Text = "PrintG"
        Me.PrintG.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(140, 20)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(2950, 1650)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "bmp"
        Me.SaveFileDialog1.Filter = "Image Files(*.BMP)|*.BMP"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'RPik2r
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1923, 1050)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PrintG)
        Me.Controls.Add(Me.SaveG)
        Me.Controls.Add(Me.PrevP)
        Me.Controls.Add(Me.NextP)
        Me.Controls.Add(Me.Run)
        Me.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.Name = "RPik2r"
        Me.Text = "RPik2r"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Run As Button
    Friend WithEvents NextP As Button
    Friend WithEvents PrevP As Button
    Friend WithEvents SaveG As Button
    Friend WithEvents PrintG As Button
    Friend WithEvents PrintDocument1 As Printing.PrintDocument
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents PrintDialog1 As PrintDialog
End Class
