<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(Form1))
        Button1 = New Button()
        Button2 = New Button()
        ProgressBar1 = New ProgressBar()
        Label1 = New Label()
        Label2 = New Label()
        Label3 = New Label()
        Label4 = New Label()
        Label5 = New Label()
        Label6 = New Label()
        Label7 = New Label()
        ImageList1 = New ImageList(components)
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(40, 232)
        Button1.Name = "Button1"
        Button1.Size = New Size(162, 54)
        Button1.TabIndex = 0
        Button1.Text = "Instalar"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Button2
        ' 
        Button2.Location = New Point(40, 292)
        Button2.Name = "Button2"
        Button2.Size = New Size(162, 54)
        Button2.TabIndex = 1
        Button2.Text = "Sair"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' ProgressBar1
        ' 
        ProgressBar1.Location = New Point(208, 232)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New Size(599, 114)
        ProgressBar1.TabIndex = 2
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("Impact", 36F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label1.ForeColor = Color.Firebrick
        Label1.Location = New Point(40, 93)
        Label1.Name = "Label1"
        Label1.Size = New Size(124, 60)
        Label1.TabIndex = 3
        Label1.Text = "DRASATO"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("Impact", 36F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label2.ForeColor = Color.IndianRed
        Label2.Location = New Point(40, 33)
        Label2.Name = "Label2"
        Label2.Size = New Size(124, 60)
        Label2.TabIndex = 4
        Label2.Text = "DRASATO"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("Impact", 36F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label3.ForeColor = Color.Maroon
        Label3.Location = New Point(40, 153)
        Label3.Name = "Label3"
        Label3.Size = New Size(124, 60)
        Label3.TabIndex = 5
        Label3.Text = "DRASATO"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Font = New Font("Impact", 36F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label4.ForeColor = Color.Firebrick
        Label4.Location = New Point(704, 169)
        Label4.Name = "Label4"
        Label4.Size = New Size(103, 60)
        Label4.TabIndex = 6
        Label4.Text = "v1.0"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Font = New Font("Yu Gothic UI Light", 15.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label5.ForeColor = Color.Firebrick
        Label5.Location = New Point(208, 186)
        Label5.Name = "Label5"
        Label5.Size = New Size(257, 30)
        Label5.TabIndex = 7
        Label5.Text = "Instalador do GTA + SA-MP"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Font = New Font("Yu Gothic UI Light", 15.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label6.ForeColor = Color.Firebrick
        Label6.Location = New Point(767, 376)
        Label6.Name = "Label6"
        Label6.Size = New Size(40, 30)
        Label6.TabIndex = 8
        Label6.Text = "0%"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Font = New Font("Yu Gothic UI Light", 15.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label7.ForeColor = Color.Firebrick
        Label7.Location = New Point(40, 376)
        Label7.Name = "Label7"
        Label7.Size = New Size(236, 30)
        Label7.TabIndex = 9
        Label7.Text = "game.server.example:7777"
        ' 
        ' ImageList1
        ' 
        ImageList1.ColorDepth = ColorDepth.Depth32Bit
        ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), ImageListStreamer)
        ImageList1.TransparentColor = Color.Transparent
        ImageList1.Images.SetKeyName(0, "R.jpg")
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(838, 443)
        Controls.Add(Label7)
        Controls.Add(Label6)
        Controls.Add(Label5)
        Controls.Add(Label4)
        Controls.Add(Label3)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Controls.Add(ProgressBar1)
        Controls.Add(Button2)
        Controls.Add(Button1)
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        MaximizeBox = False
        Name = "Form1"
        Text = "DRASATO - Instalador Game"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents ImageList1 As ImageList
End Class
