Imports System.IO
Imports System.Text.RegularExpressions
Imports ExampleHost
Imports Mellaria.GARVEREN.GARVERENCrypto
Imports Xunit

''' <summary>The export as the example host runs it, through DefaultPlugin, KHExp and clsSOAP to the stand-in service.</summary>
Public Class ExportTests
    Implements IDisposable
    Private ReadOnly mService As New ImporterService.ImporterService(8443, "demo", "secret")
    ''' <summary>
    ''' Once the constructor redirects Console to it, this holds the service's one line per record
    ''' taken; the example host writes to its own writer instead.
    ''' </summary>
    Private ReadOnly mServiceLog As New StringWriter
    Private ReadOnly mConsole As TextWriter = Console.Out
    ''' <summary>
    ''' GetTempFileName creates the file empty, so the settings start with no options and
    ''' GetUserOption gives each default.
    ''' </summary>
    Private ReadOnly mSettingsFile As String = Path.GetTempFileName()
    ''' <summary>
    ''' Only the settings methods are used here, and they never read Data, so no DataSet is needed;
    ''' Export hands the same file to the example host.
    ''' </summary>
    Private ReadOnly mSettings As New HostConnect(mSettingsFile, Nothing)

    Public Sub New()
        ' Redirected before any export runs, so every record line the service prints lands in
        ' mServiceLog; Dispose puts the console back.
        Console.SetOut(mServiceLog)
        mService.Start()
        ' This URL is saved under user 0, while SaveLogin saves under user 1, the example host's
        ' UserID; the URL's port is the service's.
        mSettings.SetUserOption(0, "Export", "KrediidihaldusURL", "https://localhost:8443/importer/wsdl.php", True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the listener makes GetContext throw in the serving thread, which ends its loop.
        mService.Stop()
        Console.SetOut(mConsole)
        File.Delete(mSettingsFile)
    End Sub

    ''' <summary>
    ''' Saves the login where the plug-in finds it: the name as plain text, and the password as
    ''' DES56 Base64 text under the same key text the tests decrypt with.
    ''' </summary>
    Private Sub SaveLogin(userName As String, password As String)
        mSettings.SetUserOption(1, "Krediidihaldus", "UserName", userName, True)
        mSettings.SetUserOption(1, "Krediidihaldus", "Password", New DES56("KEY_HERE").Encrypt(password), True)
    End Sub

    Private Function SavedPassword() As String
        ' Gives "" when no password was ever saved, because "" is the default passed here.
        Return CStr(mSettings.GetUserOption(1, "Krediidihaldus", "Password", "", False))
    End Function

    ''' <summary>Runs the example host with the lines typed at its input box; gives what it showed.</summary>
    Private Function Export(typed As String, Optional dataFile As String = "invoices.xml") As String
        ' ConsoleCallback reads one line of the typed text per entry, and ReadLine gives Nothing
        ' at the end, which cancels: Export("") cancels any prompt at once, while Export(vbLf)
        ' answers the first entry with an empty line.
        Dim shown As New StringWriter
        ' Path.Combine keeps a rooted second path, so a full path such as a temp file is used as
        ' it is, and a bare name is looked up beside the test assembly.
        Program.Run(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, dataFile), mSettingsFile, "eng", New StringReader(typed), shown)
        Return shown.ToString()
    End Function

    <Fact>
    Public Sub ExportsWithTheSavedLogin()
        SaveLogin("demo", "secret")
        ' Empty input would cancel any prompt, so a successful send shows that the saved login was
        ' used without asking.
        Dim shown As String = Export("")

        Assert.DoesNotContain("GARVERENUser", shown)
        Assert.Contains("Data successfully sent", shown)
        ' Counts the service's log lines that start with sendCustomer:, one per customer taken.
        Assert.Equal(2, Regex.Matches(mServiceLog.ToString(), "^sendCustomer:", RegexOptions.Multiline).Count)
        Assert.Equal({"Mart Mets, +372 5100 0002", "EE382200221020145685"}, {mService.Customers("101")("contactPerson"), mService.Customers("101")("bankAccount")})
        Assert.Equal({"Liis Lepp, +372 5200 0003", "EE701700017000123456"}, {mService.Customers("102")("contactPerson"), mService.Customers("102")("bankAccount")})
        ' Invoices keep the order in which the service received them; each pairs its externalId
        ' with its currencyId.
        Assert.Equal({"5001:1", "5002:8", "5003:1"}, mService.Invoices.Select(Function(invoice) invoice("externalId") & ":" & invoice("currencyId")))
        Assert.Equal("demo", mSettings.GetUserOption(1, "Krediidihaldus", "UserName", "", False))
        ' The password is saved only in encrypted form, and it decrypts back to the one the
        ' service accepted.
        Assert.NotEqual("secret", SavedPassword())
        Assert.Equal("secret", New DES56("KEY_HERE").Decrypt(SavedPassword()))
    End Sub

    <Fact>
    Public Sub CancelledLoginSendsAndSavesNothing()
        ' The single empty line answers the first entry, which ConsoleCallback treats as a cancel.
        Dim shown As String = Export(vbLf)

        Assert.Contains("GARVERENUser: ", shown)
        Assert.DoesNotContain("Data successfully sent", shown)
        Assert.Empty(mService.Customers)
        Assert.Empty(mService.Invoices)
        ' Both options read back as the default "", so the cancelled login saved nothing.
        Assert.Equal("", mSettings.GetUserOption(1, "Krediidihaldus", "UserName", "", False))
        Assert.Equal("", SavedPassword())
    End Sub

    <Fact>
    Public Sub WrongSavedPasswordAsksAgainAndGoesOn()
        SaveLogin("demo", "wrong")
        ' The service answers the wrong saved password with a fault, and the two typed lines then
        ' answer the entries of the new prompt.
        Dim shown As String = Export("demo" & vbLf & "secret" & vbLf)

        ' Typed answers are not echoed into shown, so the two prompts follow each other directly
        ' after the rejection message.
        Assert.Matches("Invalid username or password\s+GARVERENUser: password: ", shown)
        Assert.Contains("Data successfully sent", shown)
        Assert.Equal(2, mService.Customers.Count)
        Assert.Equal(3, mService.Invoices.Count)
        ' The newly typed password has replaced the wrong one in the settings.
        Assert.Equal("secret", New DES56("KEY_HERE").Decrypt(SavedPassword()))
    End Sub

    <Fact>
    Public Sub FailuresAreShownTogetherAndLogged()
        SaveLogin("demo", "secret")
        ' Nothing listens on 8444, so every send fails.
        mSettings.SetUserOption(0, "Export", "KrediidihaldusURL", "https://localhost:8444/importer/wsdl.php", True)
        Dim log As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "KrediidihaldusExp.log")
        ' This is the log's length before the run, so below only the text appended by this run is
        ' counted.
        Dim logged As Integer = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        Dim shown As String = Export("")

        Assert.DoesNotContain("Data successfully sent", shown)
        ' Each of the three invoices and the customers sent with them fail, and all go into one message.
        Assert.Equal(6, Regex.Matches(shown, "Sending data to Krediidihaldus failed").Count)
        Assert.Equal(6, Regex.Matches(File.ReadAllText(log).Substring(logged), "Sending data to Krediidihaldus failed").Count)
    End Sub

    <Fact>
    Public Sub ErrorInTheDataIsShownAsAFailure()
        SaveLogin("demo", "secret")
        Dim dataFile As String = Path.GetTempFileName()
        ' Removes each DocDate element with this exact text; DataSet.ReadXml then leaves that
        ' row's DocDate as DBNull, whose type name the failure message is expected to quote.
        File.WriteAllText(dataFile, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "invoices.xml")).Replace("<DocDate>2026-11-05T00:00:00</DocDate>", ""))
        Dim shown As String = Export("", dataFile)
        File.Delete(dataFile)

        Assert.DoesNotContain("Data successfully sent", shown)
        Assert.Contains("'DBNull'", shown)
        ' Exactly one invoice is still expected to reach the service.
        Assert.Single(mService.Invoices)
    End Sub
End Class
