<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'The configuration program's jobs, through its main form as My.Application shows it, against the stand-in.
Public Class MainFormTests
    Implements IClassFixture(Of StandIn), IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the test class for each test, so each test gets its own
    ''' form, shown in the constructor and closed in Dispose.
    ''' </summary>
    Private ReadOnly form As New MainForm()

    Public Sub New()
        Dim dataContext As New PieceCounterConduitDataContext()
        ' The account is stored before Show, because Show raises Load, which reads the stored
        ' settings into the text boxes.
        dataContext.SaveAppConfig(StandIn.Account())
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
    End Sub

    Private Function Click(buttonName As String) As String
        ' Controls are looked up by name in form.Controls. The click handler runs before
        ' PerformClick returns, so the status label already holds its result.
        CType(form.Controls(buttonName), Button).PerformClick()
        Return form.Controls("StatusLabel").Text
    End Function

    <Fact>
    Public Sub OpensShowingStoredSettings()
        Dim stored = StandIn.Account()
        Assert.Equal({stored.ConduitUserName, stored.ConduitPassword, stored.CustomerCode, stored.WebServiceUrl, stored.ServerIP, stored.KeywordWebServiceUrl, stored.KeywordPassword},
                     {"ConduitUserName", "ConduitPassword", "CustomerCode", "WebServiceUrl", "ServerIP", "KeywordWebServiceUrl", "KeywordPassword"}.Select(Function(name) form.Controls(name & "TextBox").Text))
    End Sub

    <Fact>
    Public Sub ValidatesCustomerAccountAsEntered()
        Assert.Equal("The customer account is valid.", Click("ValidateCustomerButton"))
        ' The handlers read the boxes at click time, so changing only the password is enough to
        ' make the same account fail.
        form.Controls("ConduitPasswordTextBox").Text = "wrong"
        Assert.Equal("The customer account is not valid.", Click("ValidateCustomerButton"))
        form.Controls("WebServiceUrlTextBox").Text = "http://127.0.0.1:9"
        Assert.StartsWith("The customer account could not be validated: ", Click("ValidateCustomerButton"))
    End Sub

    <Fact>
    Public Sub ChecksKeywordPassword()
        Assert.Equal("The keyword configuration is valid.", Click("CheckKeywordButton"))
        form.Controls("KeywordWebServiceUrlTextBox").Text = ""
        Assert.StartsWith("The keyword password could not be checked: ", Click("CheckKeywordButton"))
    End Sub

    <Fact>
    Public Sub SaveInsertsThenUpdates()
        Using connection As New Data.SQLite.SQLiteConnection("Data Source=" & IO.Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PieceCounterConduit", "PieceCounterConduit.sqlite3"))
            connection.Open()
            ' The table is emptied so the first save below has no existing row.
            Call New Data.SQLite.SQLiteCommand("DELETE FROM AppConfig", connection).ExecuteNonQuery()
        End Using

        form.Controls("CustomerCodeTextBox").Text = "CUST02"
        Assert.Equal("The settings are saved.", Click("SaveButton"))
        ' The value is read back through a new data context, so it comes from the database and not
        ' from the form's object.
        Assert.Equal("CUST02", New PieceCounterConduitDataContext().GetAppConfig().CustomerCode)

        form.Controls("ServerIPTextBox").Text = "127.0.0.2"
        Assert.Equal("The settings are saved.", Click("SaveButton"))
        Dim saved = New PieceCounterConduitDataContext().GetAppConfig()
        Assert.Equal({"CUST02", "127.0.0.2", "conduituser"}, {saved.CustomerCode, saved.ServerIP, saved.ConduitUserName})
    End Sub
End Class
