<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Update1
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Update1))
        Me.Button_TurnBack = New System.Windows.Forms.Button()
        Me.Button_Next = New System.Windows.Forms.Button()
        Me.TablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Label_Item = New System.Windows.Forms.Label()
        Me.Label_Ver = New System.Windows.Forms.Label()
        Me.Label_VerFW = New System.Windows.Forms.Label()
        Me.Label_VerManual = New System.Windows.Forms.Label()
        Me.Label_VerUtility = New System.Windows.Forms.Label()
        Me.Label_ItemFW = New System.Windows.Forms.Label()
        Me.Label_ItemManual = New System.Windows.Forms.Label()
        Me.Label_ItemUtility = New System.Windows.Forms.Label()
        Me.Label_Message = New System.Windows.Forms.Label()
        Me.Button_Proxy = New System.Windows.Forms.Button()
        Me.TablePanel.SuspendLayout
        Me.SuspendLayout
        '
        'Button_TurnBack
        '
        Me.Button_TurnBack.DialogResult = System.Windows.Forms.DialogResult.No
        resources.ApplyResources(Me.Button_TurnBack, "Button_TurnBack")
        Me.Button_TurnBack.Name = "Button_TurnBack"
        Me.Button_TurnBack.UseVisualStyleBackColor = true
        '
        'Button_Next
        '
        Me.Button_Next.DialogResult = System.Windows.Forms.DialogResult.Yes
        resources.ApplyResources(Me.Button_Next, "Button_Next")
        Me.Button_Next.Name = "Button_Next"
        Me.Button_Next.UseVisualStyleBackColor = true
        '
        'TablePanel
        '
        resources.ApplyResources(Me.TablePanel, "TablePanel")
        Me.TablePanel.Controls.Add(Me.Label_Item, 0, 0)
        Me.TablePanel.Controls.Add(Me.Label_Ver, 1, 0)
        Me.TablePanel.Controls.Add(Me.Label_VerFW, 1, 1)
        Me.TablePanel.Controls.Add(Me.Label_VerManual, 1, 2)
        Me.TablePanel.Controls.Add(Me.Label_VerUtility, 1, 3)
        Me.TablePanel.Controls.Add(Me.Label_ItemFW, 0, 1)
        Me.TablePanel.Controls.Add(Me.Label_ItemManual, 0, 2)
        Me.TablePanel.Controls.Add(Me.Label_ItemUtility, 0, 3)
        Me.TablePanel.Name = "TablePanel"
        '
        'Label_Item
        '
        resources.ApplyResources(Me.Label_Item, "Label_Item")
        Me.Label_Item.Name = "Label_Item"
        '
        'Label_Ver
        '
        resources.ApplyResources(Me.Label_Ver, "Label_Ver")
        Me.Label_Ver.Name = "Label_Ver"
        '
        'Label_VerFW
        '
        resources.ApplyResources(Me.Label_VerFW, "Label_VerFW")
        Me.Label_VerFW.Name = "Label_VerFW"
        '
        'Label_VerManual
        '
        resources.ApplyResources(Me.Label_VerManual, "Label_VerManual")
        Me.Label_VerManual.Name = "Label_VerManual"
        '
        'Label_VerUtility
        '
        resources.ApplyResources(Me.Label_VerUtility, "Label_VerUtility")
        Me.Label_VerUtility.Name = "Label_VerUtility"
        '
        'Label_ItemFW
        '
        resources.ApplyResources(Me.Label_ItemFW, "Label_ItemFW")
        Me.Label_ItemFW.Name = "Label_ItemFW"
        '
        'Label_ItemManual
        '
        resources.ApplyResources(Me.Label_ItemManual, "Label_ItemManual")
        Me.Label_ItemManual.Name = "Label_ItemManual"
        '
        'Label_ItemUtility
        '
        resources.ApplyResources(Me.Label_ItemUtility, "Label_ItemUtility")
        Me.Label_ItemUtility.Name = "Label_ItemUtility"
        '
        'Label_Message
        '
        resources.ApplyResources(Me.Label_Message, "Label_Message")
        Me.Label_Message.Name = "Label_Message"
        '
        'Button_Proxy
        '
        resources.ApplyResources(Me.Button_Proxy, "Button_Proxy")
        Me.Button_Proxy.Name = "Button_Proxy"
        Me.Button_Proxy.UseVisualStyleBackColor = true
        '
        'frm_Update1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = false
        Me.Controls.Add(Me.TablePanel)
        Me.Controls.Add(Me.Label_Message)
        Me.Controls.Add(Me.Button_Proxy)
        Me.Controls.Add(Me.Button_Next)
        Me.Controls.Add(Me.Button_TurnBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frm_Update1"
        Me.TablePanel.ResumeLayout(false)
        Me.TablePanel.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Button_TurnBack As System.Windows.Forms.Button
    Friend WithEvents Button_Next As System.Windows.Forms.Button
    Friend WithEvents TablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label_Message As System.Windows.Forms.Label
    Friend WithEvents Label_Item As System.Windows.Forms.Label
    Friend WithEvents Label_Ver As System.Windows.Forms.Label
    Friend WithEvents Label_VerFW As System.Windows.Forms.Label
    Friend WithEvents Label_VerManual As System.Windows.Forms.Label
    Friend WithEvents Label_VerUtility As System.Windows.Forms.Label
    Friend WithEvents Button_Proxy As System.Windows.Forms.Button
    Friend WithEvents Label_ItemFW As System.Windows.Forms.Label
    Friend WithEvents Label_ItemManual As System.Windows.Forms.Label
    Friend WithEvents Label_ItemUtility As System.Windows.Forms.Label
End Class
