<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ConduitUserNameLabel = New System.Windows.Forms.Label()
        Me.ConduitUserNameTextBox = New System.Windows.Forms.TextBox()
        Me.ConduitPasswordLabel = New System.Windows.Forms.Label()
        Me.ConduitPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.CustomerCodeLabel = New System.Windows.Forms.Label()
        Me.CustomerCodeTextBox = New System.Windows.Forms.TextBox()
        Me.WebServiceUrlLabel = New System.Windows.Forms.Label()
        Me.WebServiceUrlTextBox = New System.Windows.Forms.TextBox()
        Me.ServerIPLabel = New System.Windows.Forms.Label()
        Me.ServerIPTextBox = New System.Windows.Forms.TextBox()
        Me.KeywordWebServiceUrlLabel = New System.Windows.Forms.Label()
        Me.KeywordWebServiceUrlTextBox = New System.Windows.Forms.TextBox()
        Me.KeywordPasswordLabel = New System.Windows.Forms.Label()
        Me.KeywordPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.ValidateCustomerButton = New System.Windows.Forms.Button()
        Me.CheckKeywordButton = New System.Windows.Forms.Button()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ConduitUserNameLabel
        '
        Me.ConduitUserNameLabel.Location = New System.Drawing.Point(12, 15)
        Me.ConduitUserNameLabel.Name = "ConduitUserNameLabel"
        Me.ConduitUserNameLabel.Size = New System.Drawing.Size(150, 20)
        Me.ConduitUserNameLabel.Text = "Conduit user name:"
        '
        'ConduitUserNameTextBox
        '
        Me.ConduitUserNameTextBox.Location = New System.Drawing.Point(170, 12)
        Me.ConduitUserNameTextBox.Name = "ConduitUserNameTextBox"
        Me.ConduitUserNameTextBox.Size = New System.Drawing.Size(320, 20)
        Me.ConduitUserNameTextBox.TabIndex = 0
        '
        'ConduitPasswordLabel
        '
        Me.ConduitPasswordLabel.Location = New System.Drawing.Point(12, 43)
        Me.ConduitPasswordLabel.Name = "ConduitPasswordLabel"
        Me.ConduitPasswordLabel.Size = New System.Drawing.Size(150, 20)
        Me.ConduitPasswordLabel.Text = "Conduit password:"
        '
        'ConduitPasswordTextBox
        '
        Me.ConduitPasswordTextBox.Location = New System.Drawing.Point(170, 40)
        Me.ConduitPasswordTextBox.Name = "ConduitPasswordTextBox"
        Me.ConduitPasswordTextBox.Size = New System.Drawing.Size(320, 20)
        Me.ConduitPasswordTextBox.TabIndex = 1
        '
        'CustomerCodeLabel
        '
        Me.CustomerCodeLabel.Location = New System.Drawing.Point(12, 71)
        Me.CustomerCodeLabel.Name = "CustomerCodeLabel"
        Me.CustomerCodeLabel.Size = New System.Drawing.Size(150, 20)
        Me.CustomerCodeLabel.Text = "Customer code:"
        '
        'CustomerCodeTextBox
        '
        Me.CustomerCodeTextBox.Location = New System.Drawing.Point(170, 68)
        Me.CustomerCodeTextBox.Name = "CustomerCodeTextBox"
        Me.CustomerCodeTextBox.Size = New System.Drawing.Size(320, 20)
        Me.CustomerCodeTextBox.TabIndex = 2
        '
        'WebServiceUrlLabel
        '
        Me.WebServiceUrlLabel.Location = New System.Drawing.Point(12, 99)
        Me.WebServiceUrlLabel.Name = "WebServiceUrlLabel"
        Me.WebServiceUrlLabel.Size = New System.Drawing.Size(150, 20)
        Me.WebServiceUrlLabel.Text = "Web service URL:"
        '
        'WebServiceUrlTextBox
        '
        Me.WebServiceUrlTextBox.Location = New System.Drawing.Point(170, 96)
        Me.WebServiceUrlTextBox.Name = "WebServiceUrlTextBox"
        Me.WebServiceUrlTextBox.Size = New System.Drawing.Size(320, 20)
        Me.WebServiceUrlTextBox.TabIndex = 3
        '
        'ServerIPLabel
        '
        Me.ServerIPLabel.Location = New System.Drawing.Point(12, 127)
        Me.ServerIPLabel.Name = "ServerIPLabel"
        Me.ServerIPLabel.Size = New System.Drawing.Size(150, 20)
        Me.ServerIPLabel.Text = "Server IP:"
        '
        'ServerIPTextBox
        '
        Me.ServerIPTextBox.Location = New System.Drawing.Point(170, 124)
        Me.ServerIPTextBox.Name = "ServerIPTextBox"
        Me.ServerIPTextBox.Size = New System.Drawing.Size(320, 20)
        Me.ServerIPTextBox.TabIndex = 4
        '
        'KeywordWebServiceUrlLabel
        '
        Me.KeywordWebServiceUrlLabel.Location = New System.Drawing.Point(12, 155)
        Me.KeywordWebServiceUrlLabel.Name = "KeywordWebServiceUrlLabel"
        Me.KeywordWebServiceUrlLabel.Size = New System.Drawing.Size(150, 20)
        Me.KeywordWebServiceUrlLabel.Text = "Keyword web service URL:"
        '
        'KeywordWebServiceUrlTextBox
        '
        Me.KeywordWebServiceUrlTextBox.Location = New System.Drawing.Point(170, 152)
        Me.KeywordWebServiceUrlTextBox.Name = "KeywordWebServiceUrlTextBox"
        Me.KeywordWebServiceUrlTextBox.Size = New System.Drawing.Size(320, 20)
        Me.KeywordWebServiceUrlTextBox.TabIndex = 5
        '
        'KeywordPasswordLabel
        '
        Me.KeywordPasswordLabel.Location = New System.Drawing.Point(12, 183)
        Me.KeywordPasswordLabel.Name = "KeywordPasswordLabel"
        Me.KeywordPasswordLabel.Size = New System.Drawing.Size(150, 20)
        Me.KeywordPasswordLabel.Text = "Keyword password:"
        '
        'KeywordPasswordTextBox
        '
        Me.KeywordPasswordTextBox.Location = New System.Drawing.Point(170, 180)
        Me.KeywordPasswordTextBox.Name = "KeywordPasswordTextBox"
        Me.KeywordPasswordTextBox.Size = New System.Drawing.Size(320, 20)
        Me.KeywordPasswordTextBox.TabIndex = 6
        '
        'ValidateCustomerButton
        '
        Me.ValidateCustomerButton.Location = New System.Drawing.Point(12, 212)
        Me.ValidateCustomerButton.Name = "ValidateCustomerButton"
        Me.ValidateCustomerButton.Size = New System.Drawing.Size(154, 26)
        Me.ValidateCustomerButton.TabIndex = 7
        Me.ValidateCustomerButton.Text = "Validate account"
        '
        'CheckKeywordButton
        '
        Me.CheckKeywordButton.Location = New System.Drawing.Point(174, 212)
        Me.CheckKeywordButton.Name = "CheckKeywordButton"
        Me.CheckKeywordButton.Size = New System.Drawing.Size(154, 26)
        Me.CheckKeywordButton.TabIndex = 8
        Me.CheckKeywordButton.Text = "Check keyword password"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(336, 212)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(154, 26)
        Me.SaveButton.TabIndex = 9
        Me.SaveButton.Text = "Save"
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(12, 248)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(478, 40)
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(502, 298)
        Me.Controls.Add(Me.ConduitUserNameLabel)
        Me.Controls.Add(Me.ConduitUserNameTextBox)
        Me.Controls.Add(Me.ConduitPasswordLabel)
        Me.Controls.Add(Me.ConduitPasswordTextBox)
        Me.Controls.Add(Me.CustomerCodeLabel)
        Me.Controls.Add(Me.CustomerCodeTextBox)
        Me.Controls.Add(Me.WebServiceUrlLabel)
        Me.Controls.Add(Me.WebServiceUrlTextBox)
        Me.Controls.Add(Me.ServerIPLabel)
        Me.Controls.Add(Me.ServerIPTextBox)
        Me.Controls.Add(Me.KeywordWebServiceUrlLabel)
        Me.Controls.Add(Me.KeywordWebServiceUrlTextBox)
        Me.Controls.Add(Me.KeywordPasswordLabel)
        Me.Controls.Add(Me.KeywordPasswordTextBox)
        Me.Controls.Add(Me.ValidateCustomerButton)
        Me.Controls.Add(Me.CheckKeywordButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.StatusLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.Text = "Piece Counter Conduit Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ConduitUserNameLabel As System.Windows.Forms.Label
    Friend WithEvents ConduitUserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConduitPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ConduitPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CustomerCodeLabel As System.Windows.Forms.Label
    Friend WithEvents CustomerCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebServiceUrlLabel As System.Windows.Forms.Label
    Friend WithEvents WebServiceUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ServerIPLabel As System.Windows.Forms.Label
    Friend WithEvents ServerIPTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KeywordWebServiceUrlLabel As System.Windows.Forms.Label
    Friend WithEvents KeywordWebServiceUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents KeywordPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents KeywordPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValidateCustomerButton As System.Windows.Forms.Button
    Friend WithEvents CheckKeywordButton As System.Windows.Forms.Button
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
End Class
