<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_ModelInformation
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_ModelInformation))
        Me.Label_Model = New System.Windows.Forms.Label()
        Me.Label_ModelValue = New System.Windows.Forms.Label()
        Me.Label_Destination = New System.Windows.Forms.Label()
        Me.Label_DestinationValue = New System.Windows.Forms.Label()
        Me.Label_FTCD = New System.Windows.Forms.Label()
        Me.Label_FTCDValue = New System.Windows.Forms.Label()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label_Model
        '
        resources.ApplyResources(Me.Label_Model, "Label_Model")
        Me.Label_Model.Name = "Label_Model"
        '
        'Label_ModelValue
        '
        resources.ApplyResources(Me.Label_ModelValue, "Label_ModelValue")
        Me.Label_ModelValue.Name = "Label_ModelValue"
        '
        'Label_Destination
        '
        resources.ApplyResources(Me.Label_Destination, "Label_Destination")
        Me.Label_Destination.Name = "Label_Destination"
        '
        'Label_DestinationValue
        '
        resources.ApplyResources(Me.Label_DestinationValue, "Label_DestinationValue")
        Me.Label_DestinationValue.Name = "Label_DestinationValue"
        '
        'Label_FTCD
        '
        resources.ApplyResources(Me.Label_FTCD, "Label_FTCD")
        Me.Label_FTCD.Name = "Label_FTCD"
        '
        'Label_FTCDValue
        '
        resources.ApplyResources(Me.Label_FTCDValue, "Label_FTCDValue")
        Me.Label_FTCDValue.Name = "Label_FTCDValue"
        '
        'Button_OK
        '
        resources.ApplyResources(Me.Button_OK, "Button_OK")
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'frm_ModelInformation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_OK)
        Me.Controls.Add(Me.Label_FTCDValue)
        Me.Controls.Add(Me.Label_FTCD)
        Me.Controls.Add(Me.Label_DestinationValue)
        Me.Controls.Add(Me.Label_Destination)
        Me.Controls.Add(Me.Label_ModelValue)
        Me.Controls.Add(Me.Label_Model)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_ModelInformation"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label_Model As System.Windows.Forms.Label
    Friend WithEvents Label_ModelValue As System.Windows.Forms.Label
    Friend WithEvents Label_Destination As System.Windows.Forms.Label
    Friend WithEvents Label_DestinationValue As System.Windows.Forms.Label
    Friend WithEvents Label_FTCD As System.Windows.Forms.Label
    Friend WithEvents Label_FTCDValue As System.Windows.Forms.Label
    Friend WithEvents Button_OK As System.Windows.Forms.Button
End Class
