<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQrCodePix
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQrCodePix))
        Me.picQrCode = New System.Windows.Forms.PictureBox()
        Me.lblAguardandoPagamento = New System.Windows.Forms.Label()
        Me.lblTempoAtual = New System.Windows.Forms.Label()
        Me.tmrContagemRegressiva = New System.Windows.Forms.Timer(Me.components)
        Me.tmrConsultaPagamento = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.lblEmpresa = New System.Windows.Forms.Label()
        Me.lblValor = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.flp = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnImprimirQrCode = New System.Windows.Forms.Button()
        Me.btnAdicionar = New System.Windows.Forms.Button()
        CType(Me.picQrCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.flp.SuspendLayout()
        Me.SuspendLayout()
        '
        'picQrCode
        '
        resources.ApplyResources(Me.picQrCode, "picQrCode")
        Me.picQrCode.Name = "picQrCode"
        Me.picQrCode.TabStop = False
        '
        'lblAguardandoPagamento
        '
        resources.ApplyResources(Me.lblAguardandoPagamento, "lblAguardandoPagamento")
        Me.lblAguardandoPagamento.Name = "lblAguardandoPagamento"
        '
        'lblTempoAtual
        '
        resources.ApplyResources(Me.lblTempoAtual, "lblTempoAtual")
        Me.lblTempoAtual.Name = "lblTempoAtual"
        '
        'tmrContagemRegressiva
        '
        Me.tmrContagemRegressiva.Enabled = True
        Me.tmrContagemRegressiva.Interval = 500
        '
        'tmrConsultaPagamento
        '
        Me.tmrConsultaPagamento.Enabled = True
        Me.tmrConsultaPagamento.Interval = 5000
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.Jalritor.ERP.PDV.My.Resources.Resources.loading
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'lblEmpresa
        '
        resources.ApplyResources(Me.lblEmpresa, "lblEmpresa")
        Me.lblEmpresa.ForeColor = System.Drawing.Color.Black
        Me.lblEmpresa.Name = "lblEmpresa"
        '
        'lblValor
        '
        resources.ApplyResources(Me.lblValor, "lblValor")
        Me.lblValor.ForeColor = System.Drawing.Color.Black
        Me.lblValor.Name = "lblValor"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblValor, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblEmpresa, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.flp)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'flp
        '
        resources.ApplyResources(Me.flp, "flp")
        Me.flp.Controls.Add(Me.btnImprimirQrCode)
        Me.flp.Controls.Add(Me.btnAdicionar)
        Me.flp.Name = "flp"
        '
        'btnImprimirQrCode
        '
        resources.ApplyResources(Me.btnImprimirQrCode, "btnImprimirQrCode")
        Me.btnImprimirQrCode.Name = "btnImprimirQrCode"
        Me.btnImprimirQrCode.UseVisualStyleBackColor = True
        '
        'btnAdicionar
        '
        resources.ApplyResources(Me.btnAdicionar, "btnAdicionar")
        Me.btnAdicionar.Name = "btnAdicionar"
        Me.btnAdicionar.UseVisualStyleBackColor = True
        '
        'frmQrCodePix
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblTempoAtual)
        Me.Controls.Add(Me.lblAguardandoPagamento)
        Me.Controls.Add(Me.picQrCode)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmQrCodePix"
        CType(Me.picQrCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.flp.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents picQrCode As PictureBox
    Friend WithEvents lblAguardandoPagamento As Label
    Friend WithEvents lblTempoAtual As Label
    Friend WithEvents tmrContagemRegressiva As Timer
    Friend WithEvents tmrConsultaPagamento As Timer
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents label1 As Label
    Friend WithEvents lblEmpresa As Label
    Friend WithEvents lblValor As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents flp As FlowLayoutPanel
    Friend WithEvents btnImprimirQrCode As Button
    Friend WithEvents btnAdicionar As Button
End Class
