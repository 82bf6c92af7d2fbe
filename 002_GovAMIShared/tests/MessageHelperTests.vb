' Runs xUnit facts against MessageHelper's lookups: smart-card result texts by number, return-code
' texts from tables with HTTP and generic fallbacks, the HTTP status text, availability per mode,
' and normalisation of blank codes. Each fact passes literal inputs straight to the shared
' methods, so the facts share no state and need no call order.
Imports GovAMI_Shared
Imports Xunit

Public Class MessageHelperTests

    <Fact>
    Public Sub SmartCardResultsReadInEnglishAndThaiAndUnlistedNumbersAsError()
        Assert.Equal("User canceled", MessageHelper.GetErrorMessageSMC(81))
        Assert.Equal("รหัสพินไม่ถูกต้อง", MessageHelper.GetErrorMessageSMC_Thai(8))
        ' Unlisted numbers such as 12 and -1 fall back to "Error " plus the number, and the Thai
        ' method uses the same English form.
        Assert.Equal("Error 12", MessageHelper.GetErrorMessageSMC(12))
        Assert.Equal("Error -1", MessageHelper.GetErrorMessageSMC_Thai(-1))
    End Sub

    <Fact>
    Public Sub ReturnCodesReadFromTheirTables()
        Assert.Equal("Service timed out", MessageHelper.GetErrorMessageAMI("90012"))
        ' The padded " 00000 " still finds its entry, so the code is trimmed before lookup.
        Assert.Equal("การเชื่อมต่อปกติ", MessageHelper.GetErrorMessageAMI_Thai(" 00000 "))
    End Sub

    <Fact>
    Public Sub UnlistedReturnCodesFallBackToHttpTextThenToError()
        ' A code with no table text tries the HTTP text next. "12345" matches neither, so both
        ' languages end with a generic label followed by the code.
        Assert.Equal("HTTP 404 Not Found", MessageHelper.GetErrorMessageAMI("00404"))
        Assert.Equal("HTTP 503 Service Unavailable", MessageHelper.GetErrorMessageAMI_Thai("00503"))
        Assert.Equal("Error 12345", MessageHelper.GetErrorMessageAMI("12345"))
        Assert.Equal("ข้อผิดพลาด 12345", MessageHelper.GetErrorMessageAMI_Thai("12345"))
    End Sub

    <Fact>
    Public Sub HttpStatusMatchesOnlyTheFiveCharacterForm()
        Assert.Equal("HTTP 404 Not Found", MessageHelper.GetHttpStatus("00404"))
        ' Only the five-character zero-padded form maps to HTTP text. "404" gives "", and so does
        ' "00000".
        Assert.Equal("", MessageHelper.GetHttpStatus("404"))
        Assert.Equal("", MessageHelper.GetHttpStatus("00000"))
    End Sub

    <Fact>
    Public Sub AvailabilityDependsOnModeWithAgentOverridingCenter()
        Assert.Equal(MessageHelper.AvailableStatus.Available, MessageHelper.GetAvailableStatus("00000", MessageHelper.AvailableMode.Center))
        ' One code can differ by mode: AX002 is Unspecified for Center but NotAvailable for Agent,
        ' while AX004 stays Unspecified for Agent.
        Assert.Equal(MessageHelper.AvailableStatus.Unspecified, MessageHelper.GetAvailableStatus("AX002", MessageHelper.AvailableMode.Center))
        Assert.Equal(MessageHelper.AvailableStatus.NotAvailable, MessageHelper.GetAvailableStatus("AX002", MessageHelper.AvailableMode.Agent))
        Assert.Equal(MessageHelper.AvailableStatus.Unspecified, MessageHelper.GetAvailableStatus("AX004", MessageHelper.AvailableMode.Agent))
        Assert.Equal(MessageHelper.AvailableStatus.Available, MessageHelper.GetAvailableStatus("A0002", MessageHelper.AvailableMode.Agent))
        Assert.Equal(MessageHelper.AvailableStatus.NotAvailable, MessageHelper.GetAvailableStatus("90012", MessageHelper.AvailableMode.Center))
        Assert.Equal(MessageHelper.AvailableStatus.Available, MessageHelper.GetAvailableStatus("90012", MessageHelper.AvailableMode.Client))
        Assert.Equal(MessageHelper.AvailableStatus.Unspecified, MessageHelper.GetAvailableStatus("A0001", MessageHelper.AvailableMode.Client))
    End Sub

    <Fact>
    Public Sub NothingAndBlankCodesBecomeX0001()
        Assert.Equal("00404", MessageHelper.FormatReturnCode(" 00404 "))
        ' Nothing and white space both become X0001. The AMI text reads that code as a
        ' proxy-connection failure, and an empty code is NotAvailable even for Client.
        Assert.Equal("X0001", MessageHelper.FormatReturnCode(Nothing))
        Assert.Equal("X0001", MessageHelper.FormatReturnCode("   "))
        Assert.Equal("Can't connect to AMI Proxy server", MessageHelper.GetErrorMessageAMI(Nothing))
        Assert.Equal(MessageHelper.AvailableStatus.NotAvailable, MessageHelper.GetAvailableStatus("", MessageHelper.AvailableMode.Client))
    End Sub

End Class
