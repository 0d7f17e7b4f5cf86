'The conduit's settings (AppConfig): shows the stored ones, checks them against the web services and saves them.
Public Class MainForm

    ''' <summary>
    ''' The one settings object for the form's lifetime. Load fills it from the database and
    ''' EnteredAppConfig writes the boxes back into it, so after any button click it holds the
    ''' entered values, whether saved or not.
    ''' </summary>
    Private appConfig As AppConfig

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load must run before any button is clicked, because EnteredAppConfig assigns into this
        ' field and throws a NullReferenceException while it is still Nothing.
        appConfig = New PieceCounterConduitDataContext().GetAppConfig()
        ConduitUserNameTextBox.Text = appConfig.ConduitUserName
        ConduitPasswordTextBox.Text = appConfig.ConduitPassword
        CustomerCodeTextBox.Text = appConfig.CustomerCode
        WebServiceUrlTextBox.Text = appConfig.WebServiceUrl
        ServerIPTextBox.Text = appConfig.ServerIP
        KeywordWebServiceUrlTextBox.Text = appConfig.KeywordWebServiceUrl
        KeywordPasswordTextBox.Text = appConfig.KeywordPassword
    End Sub

    'The settings as entered
    Private Function EnteredAppConfig() As AppConfig
        ' Every field is overwritten with the box text exactly as typed, with no trimming or
        ' checks, whether or not the box was changed.
        appConfig.ConduitUserName = ConduitUserNameTextBox.Text
        appConfig.ConduitPassword = ConduitPasswordTextBox.Text
        appConfig.CustomerCode = CustomerCodeTextBox.Text
        appConfig.WebServiceUrl = WebServiceUrlTextBox.Text
        appConfig.ServerIP = ServerIPTextBox.Text
        appConfig.KeywordWebServiceUrl = KeywordWebServiceUrlTextBox.Text
        appConfig.KeywordPassword = KeywordPasswordTextBox.Text
        Return appConfig
    End Function

    Private Sub ValidateCustomerButton_Click(sender As Object, e As EventArgs) Handles ValidateCustomerButton.Click
        Try
            ' A False answer and a thrown exception give different messages, and only the
            ' exception adds its own text.
            If CustomerConfiguration.Validate(EnteredAppConfig()) Then
                StatusLabel.Text = "The customer account is valid."
            Else
                StatusLabel.Text = "The customer account is not valid."
            End If
        Catch ex As Exception
            StatusLabel.Text = "The customer account could not be validated: " & ex.Message
        End Try
    End Sub

    Private Sub CheckKeywordButton_Click(sender As Object, e As EventArgs) Handles CheckKeywordButton.Click
        Try
            Dim articleCode As New KeywordWebService.ArticleCode()
            articleCode.Url = EnteredAppConfig().FullKeywordWebServiceUrl
            ' This reads the field directly, and it holds the entered keyword password only
            ' because EnteredAppConfig ran on the line above.
            StatusLabel.Text = articleCode.ValidateKeywordConfiguration(appConfig.KeywordPassword)
        Catch ex As Exception
            StatusLabel.Text = "The keyword password could not be checked: " & ex.Message
        End Try
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        Try
            ' A new data context is made for each save, and the status changes to saved only if
            ' SaveAppConfig returns without an exception.
            Dim dataContext As New PieceCounterConduitDataContext()
            dataContext.SaveAppConfig(EnteredAppConfig())
            StatusLabel.Text = "The settings are saved."
        Catch ex As Exception
            StatusLabel.Text = "The settings could not be saved: " & ex.Message
        End Try
    End Sub
End Class
