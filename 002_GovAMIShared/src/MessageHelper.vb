' Turns numeric smart-card reader results and string return codes into English or Thai display
' text, and sorts string codes into available, not available or unspecified for a center, client
' or agent view. Every method that takes a string code first passes it through FormatReturnCode,
' which trims it and turns a zero-length code into X0001, so all lookups share one normalized
' form. The two AMI message functions look the code up in their own tables. For any code they do
' not list, they fall back to GetHttpStatus and then to a generic error text. GetAvailableStatus
' instead checks the normalized code against the private shared arrays and picks which arrays to
' use from the mode it is given. The shared IsServerSide flag is read during normalization and
' English message lookup, and it is one value for every caller in the AppDomain.
Imports GeneralHelper_VbNet

''' <summary>
''' Holds only Shared members and nested types, so its lookup tables and the IsServerSide flag exist
''' once per AppDomain, and callers use it without creating an instance.
''' </summary>
Public Class MessageHelper

    ''' <summary>
    ''' Process-wide flag that starts as False and is read by FormatReturnCode and
    ''' GetErrorMessageAMI; setting it from one caller changes it for every other caller in the same
    ''' AppDomain.
    ''' </summary>
    Public Shared IsServerSide As Boolean = False

    ''' <summary>
    ''' Codes that GetAvailableStatus reports as Available in Center and Agent mode. Matching is an
    ''' exact, case-sensitive comparison with the normalized code, and FormatReturnCode does not
    ''' pad, so a caller's 1 never matches 00001.
    ''' </summary>
    Private Shared _CodeCenter_Available() As String = New String() {"00000", "00001",
                                                                     "00815", "00870",
                                                                     "99301", "99304", "99305",
                                                                     "99701", "99702", "99703", "99707",
                                                                     "99989",
                                                                     "99991", "99992", "99993", "99994", "99995"}
    ''' <summary>
    ''' Center and Agent codes that are neither available nor unavailable. Any code absent from both
    ''' this array and _CodeCenter_Available is NotAvailable in those modes, so removing an entry
    ''' here turns it into NotAvailable. The array holds the thirteen HTTP codes known to
    ''' GetHttpStatus and AX001 to AX005, which Agent mode then refines.
    ''' </summary>
    Private Shared _CodeCenter_Unspecified() As String = New String() {"00410", "90011", "90013", "90015", "90020", "90021",
                                                                       "90025", "90026", "90027", "90028", "90029",
                                                                       "90500",
                                                                       "91001", "91002",
                                                                       "95010", "95011", "95012", "95013", "95014",
                                                                       "95015", "95016", "95017", "95018",
                                                                       "99706",
                                                                       "99801",
                                                                       "99983",
                                                                       "99990",
                                                                       "99997",
                                                                       "99999",
                                                                       "115", "-1033", "-1251", "-1722",
                                                                       "00204", "00400", "00401", "00403", "00404", "00405", "00408", "00429",
                                                                       "00500", "00501", "00502", "00503", "00504",
                                                                       "X0002", "X0006", "X0007",
                                                                       "A0000", "A0002", "A0003", "A0004",
                                                                       "AX001", "AX002", "AX003", "AX004", "AX005"}

    ''' <summary>
    ''' Agent-mode override: A0002 comes out Unspecified from the center arrays and is raised to
    ''' Available in Agent mode.
    ''' </summary>
    Private Shared _CodeAgent_Available() As String = New String() {"A0002"}
    ''' <summary>
    ''' Checked before _CodeAgent_Available. AX001 to AX003 are Unspecified for Center but become
    ''' NotAvailable for Agent. AX004 and AX005 are not listed here, so they stay Unspecified in
    ''' Agent mode.
    ''' </summary>
    Private Shared _CodeAgent_NotAvailable() As String = New String() {"AX001", "AX002", "AX003"}

    ''' <summary>
    ''' Not read by GetAvailableStatus. Both codes are in _CodeCenter_Unspecified and in neither
    ''' agent override, so Agent mode already yields Unspecified for them.
    ''' </summary>
    Public Shared CodeAgent_Unspecified() As String = New String() {
        "A0000", "A0003"
    }
    ''' <summary>
    ''' Shares A0000 with CodeAgent_Unspecified and adds AX004. GetAvailableStatus in Agent mode
    ''' returns Unspecified for both codes, because AX004, unlike AX001 to AX003, has no agent
    ''' override.
    ''' </summary>
    Public Shared CodeAgent_UnspecifiedForced() As String = New String() {
        "A0000", "AX004"
    }

    ''' <summary>
    ''' Codes that Client mode reports as Available. Unlike the center arrays, it includes most
    ''' 90xxx and 95xxx service codes. For example, 90005 is Available for Client but NotAvailable
    ''' for Center, where it appears in neither center array.
    ''' </summary>
    Private Shared _CodeClient_Available() As String = New String() {"00000", "00001", "00410", "00815", "00870",
                                                                     "90005", "90007", "90008", "90009",
                                                                     "90010", "90011", "90012", "90013", "90014",
                                                                     "90015", "90016", "90020", "90021",
                                                                     "90025", "90026", "90027", "90028", "90029",
                                                                     "90040", "90043", "90044", "90045", "90046", "90048", "90050",
                                                                     "90090",
                                                                     "90500",
                                                                     "91001", "91002",
                                                                     "95001", "95002", "95003", "95004", "95005",
                                                                     "95010", "95011", "95012", "95013", "95014",
                                                                     "95015", "95016", "95017", "95018",
                                                                     "99301", "99304", "99305", "99701", "99702",
                                                                     "99703", "99706", "99707", "99801", "99983",
                                                                     "99989", "99990", "99991", "99992", "99993",
                                                                     "99994", "99995", "99997", "99999"}
    ''' <summary>
    ''' Client-mode Unspecified codes; anything in neither client array is NotAvailable. A0001 is
    ''' listed here but in neither center array, so it is Unspecified for Client yet NotAvailable
    ''' for Center and Agent.
    ''' </summary>
    Private Shared _CodeClient_Unspecified() As String = New String() {"115", "-1033", "-1251", "-1722",
                                                                       "90001",
                                                                       "00204", "00400", "00401", "00403", "00404", "00405", "00408", "00429",
                                                                       "00500", "00501", "00502", "00503", "00504",
                                                                       "X0002", "X0006", "X0007",
                                                                       "A0000", "A0001", "A0002", "A0003", "A0004",
                                                                       "AX001", "AX002", "AX003", "AX004", "AX005"}

    ''' <summary>
    ''' In GetAvailableStatus both codes are Available for Client. For Center, 90012 falls to
    ''' NotAvailable and 95011 to Unspecified.
    ''' </summary>
    Public Shared CodeCitizen_AgentAvailable_CitizenNotAvailable() As String = New String() {
        "90012",
        "95011"
    }
    ''' <summary>
    ''' X0006 is in both Unspecified arrays and in no agent override, so GetAvailableStatus returns
    ''' Unspecified for it in every mode.
    ''' </summary>
    Public Shared CodeCitizen_AgentAvailable_CitizenUnspecified() As String = New String() {
        "X0006"
    }

    ''' <summary>
    ''' Holds two SocketException message texts as constants, each written with a "SocketException:
    ''' " prefix before the message itself.
    ''' </summary>
    Public Class ExceptionMessage

        Public Const SocketConnectionAttemptFailed = "SocketException: A connection attempt failed because the connected party did not properly respond after a period of time, or established connection failed because connected host has failed to respond"
        Public Const SocketConnectionWasClosed = "SocketException: An existing connection was forcibly closed by the remote host"

    End Class

    ''' <summary>
    ''' Maps a numeric smart-card reader result to English text. Case order does not matter because
    ''' every value is distinct, so 81 and 82 match directly even though they sit after 8. Any
    ''' unlisted number, negatives included, becomes "Error " plus the number; for example, 12 gives
    ''' "Error 12".
    ''' </summary>
    Public Shared Function GetErrorMessageSMC(ByVal number As Long) As String
        Dim msg As String

        Select Case number
            Case 0
                msg = "Complete"
            Case 1
                msg = "Reader not found"
            Case 2
                msg = "Card not found"
            Case 3
                msg = "Can't get PID"
            Case 4
                msg = "Can't get CID"
            Case 5
                msg = "Can't get ADM"
            Case 6
                msg = "RequestRandom fail"
            Case 7
                msg = "Authorize type isn't PIN"
            Case 8
                msg = "PIN is incorrect"
            Case 81
                msg = "User canceled"
            Case 82
                msg = "Pin blocked"
            Case 9
                msg = "GetMatchStatus fail"
            Case 10
                msg = "EnvelopeGMS fail"
            Case 11
                msg = "VerifyMatchStatus fail"

            Case Else
                msg = "Error " & number
        End Select

        Return msg
    End Function

    ''' <summary>
    ''' Thai counterpart of GetErrorMessageSMC over the same fourteen numbers, with the same numeric
    ''' matching and fallback. The Thai wording for a number need not mirror the English text word
    ''' for word.
    ''' </summary>
    Public Shared Function GetErrorMessageSMC_Thai(ByVal number As Long) As String
        Dim msg As String

        Select Case number
            Case 0
                msg = "สำเร็จ"
            Case 1
                msg = "ไม่พบเครื่องอ่านบัตร"
            Case 2
                msg = "ไม่พบบัตร หรือบัตรไม่สามารถอ่านได้"
            Case 3
                msg = "ไม่พบข้อมูล PID"
            Case 4
                msg = "ไม่พบข้อมูล CID"
            Case 5
                msg = "ไม่พบข้อมูล ADM"
            Case 6
                msg = "RequestRandom ล้มเหลว"
            Case 7
                msg = "การยืนยันตัวตนเป็นลายนิ้วมือ หรือรหัสพินไม่สามารถใช้งานได้"
            Case 8
                msg = "รหัสพินไม่ถูกต้อง"
            Case 81
                msg = "ผู้ใช้กดยกเลิก"
            Case 82
                msg = "รหัสพินถูกบล็อก"
            Case 9
                msg = "GetMatchStatus ล้มเหลว"
            Case 10
                msg = "EnvelopeGMS ล้มเหลว"
            Case 11
                msg = "VerifyMatchStatus ล้มเหลว"

            Case Else
                ' Unlisted numbers keep the English "Error " prefix here, unlike
                ' GetErrorMessageAMI_Thai, whose fallback uses a Thai prefix.
                msg = "Error " & number
        End Select

        Return msg
    End Function

    ''' <summary>
    ''' Maps a linkage-service or GovAMI return code to English text. A code that trims to zero
    ''' length is normalized to X0001 and so reads "Can't connect to AMI Proxy server", the same
    ''' text as 107. Several codes share one text; for example, 00815, 99701 and 99991 all give
    ''' "Record not found", so the text alone cannot tell them apart. Codes missing from the table
    ''' fall through to the HTTP lookup and then to a generic error string.
    ''' </summary>
    Public Shared Function GetErrorMessageAMI(ByVal returnCode As String) As String
        ' Runs before the Select so the cases see the same normalized code that GetAvailableStatus
        ' classifies; without it a zero-length code would not become X0001.
        returnCode = FormatReturnCode(returnCode)
        Dim msg = ""

        Select Case returnCode
            ' Both 00000 and 00001 are Available in Center and Client mode, and 00001 shares the
            ' text "Next record not found" with 00870.
            Case "00000"
                msg = "Success"
            Case "00001"
                msg = "Next record not found"

            ' 00410 is Unspecified for Center but Available for Client; a code's availability
            ' comes from the arrays above, not from this text.
            Case "00410"
                msg = "No input data"
            Case "00815"
                msg = "Record not found"
            Case "00870"
                msg = "Next record not found"

            ' 90001 appears only in _CodeClient_Unspecified, so it is Unspecified for Client and
            ' NotAvailable for Center and Agent.
            Case "90001"
                msg = "User did not log in"
            Case "90005"
                msg = "Out of time"
            Case "90007"
                msg = "Invalid secret code"
            Case "90008"
                msg = "Out of quota"
            Case "90009"
                msg = "Invalid smart card"
            Case "90010"
                msg = "DOPA server unavailable or no permission"
            Case "90011"
                msg = "Incorrect input data"
            Case "90012"
                msg = "Service timed out"
            Case "90013"
                msg = "Service not released"
            Case "90014"
                msg = "Under maintenance"
            Case "90015"
                msg = "Linkage Center closed"
            Case "90016"
                msg = "Citizen did not log in"
            Case "90020"
                msg = "Key as space"
            Case "90021"
                msg = "Invalid password"
            Case "90025"
                msg = "Update account error"
            Case "90026"
                msg = "Connect DB Check X error"
            Case "90027"
                msg = "Update X error"
            Case "90028"
                msg = "Select iknoemp_card error"
            Case "90029"
                msg = "Update X space error"
            Case "90040"
                msg = "card_st error"
            Case "90043"
                msg = "Code not match in emp_card or Out of time"
            Case "90044"
                msg = "Check SAS error"
            Case "90045"
                msg = "SAS not match"
            Case "90046"
                msg = "Code sened not match in emp_card"
            Case "90048"
                msg = "No permission"
            Case "90050"
                msg = "Quota as zero"
            Case "90090"
                msg = "Invalid pin"

            ' 90500, 91001 and 91002 are Unspecified for Center but Available for Client.
            Case "90500"
                msg = "Data not found"
            Case "91001"
                msg = "EDUCATION data not found"
            Case "91002"
                msg = "SOLDIRE"

            ' 95001 to 95005 are Available for Client but NotAvailable for Center, which lists
            ' none of them, whereas 95010 to 95018 are Unspecified for Center.
            Case "95001"
                msg = "User not registered"
            Case "95002"
                msg = "Card is not lastest"
            Case "95003"
                msg = "Y data is invalid"
            Case "95004"
                msg = "No permission in Linkage Center or OfficeID is incorrect"
            Case "95005"
                msg = "OfficeID not specified for using Linkage Center"
            Case "95010"
                msg = "Provider has no permission in requested service"
            Case "95011"
                msg = "No permission in requested service"
            Case "95012"
                msg = "Requested service not found in Linkage Center"
            Case "95013"
                msg = "Linkage Center can't connect to requested service"
            Case "95014"
                msg = "Citizen permission not allow in requested service"
            Case "95015"
                msg = "Can't send data over 64KB"
            Case "95016"
                msg = "Service doesn't support code 5000"
            Case "95017"
                msg = "Service doesn't support code 6000"
            Case "95018"
                msg = "Input is not formatted to URL Encode"

            ' 99706, 99801, 99983, 99990, 99997 and 99999 are Unspecified for Center yet Available
            ' for Client; the other 99xxx codes here are Available in both modes.
            Case "99301"
                msg = "Can't verify foreigner image data"
            Case "99304"
                msg = "Foreigner image not found"
            Case "99305"
                msg = "Can't get foreigner image"
            Case "99701"
                msg = "Record not found"
            Case "99702"
                msg = "Record not found"
            Case "99703"
                msg = "Record not found"
            Case "99706"
                msg = "Update account error"
            Case "99707"
                msg = "Record not found"

                'quote from 3.7.3.28
            Case "99801"
                msg = "Insufficient parameter data"
                'quote from 3.7.3.29
            Case "99983"
                msg = "Image size is over 20 KB"
            Case "99989"
                msg = "Can't verify card list"
            Case "99990"
                msg = "Control number 2 is incorrect"
            Case "99991"
                msg = "Record not found"
            Case "99992"
                msg = "Record not found"
            Case "99993"
                msg = "Can't get image"
            Case "99994"
                msg = "Image not found"
            Case "99995"
                msg = "Can't verify image data"
            Case "99997"
                msg = "Can't verify control number"
            Case "99999"
                msg = "Invalid RequestNo"

            ' Three-digit codes are matched as they arrive because FormatReturnCode does not pad
            ' them. Of these, 115 is Unspecified for Center and Client, while 101, 107, 113 and
            ' 201 are NotAvailable there.
            Case "101"
                msg = "Request timed out"
            Case "107"
                msg = "Can't connect to AMI Proxy server"
            Case "113"
                msg = "Error receiving data"
            Case "115"
                msg = "Received data is too large"
            Case "201"
                msg = "Unknown mode"

            ' X0001 is also what a zero-length code is normalized to. Only X0002, X0006 and X0007
            ' are Unspecified in the classification arrays; X0001, X0003, X0004 and X0005 are
            ' NotAvailable in every mode.
            Case "X0001"
                msg = "Can't connect to AMI Proxy server"
            Case "X0002"
                msg = "Incorrect input data"
            Case "X0003"
                msg = "Can't connect to GovAMI Server"
            Case "X0004"
                msg = "User did not log in"
            Case "X0005"
                msg = "Invalid session"
            Case "X0006"
                msg = "Incorrect citizen input data"
            Case "X0007"
                msg = "Exception occurred"

            ' In GetAvailableStatus, A0002 is Available only in Agent mode and A0001 is
            ' Unspecified only for Client. A0000, A0003 and A0004 are Unspecified in every mode.
            Case "A0000"
                msg = "Authen in progress"
            Case "A0001"
                msg = "Agent logged out"
            Case "A0002"
                msg = "Citizen logged out"
            Case "A0003"
                msg = "Citizen authen in progress"
            Case "A0004"
                msg = "Initial connection in progress"

                'GovAMI Service
            Case "AX001"
                msg = "Authen fail"
            Case "AX002"
                msg = "Wrong passcode"
            Case "AX003"
                msg = "Incorrect input data"
            Case "AX004"
                msg = "Citizen authen fail"
            Case "AX005"
                msg = "Citizen did not log in"

            Case ""
                msg = "Can't connect to AMI Proxy server"
                If IsServerSide Then

                Else

                End If

            Case Else
                ' Unlisted codes go to GetHttpStatus, so a zero-padded HTTP status such as 00404
                ' reads "HTTP 404 Not Found". GetHttpStatus returns an empty string for any code
                ' it does not list.
                msg = GetHttpStatus(returnCode)
                ' When StringHelper.IsBlank judges the HTTP text blank, the result is "Error "
                ' followed by the normalized code. For example, 12345 has no HTTP text and, with
                ' that empty text judged blank, reads "Error 12345".
                If StringHelper.IsBlank(msg, "", True) Then
                    msg = "Error " & returnCode
                    If IsServerSide Then

                    Else

                    End If
                End If
        End Select

        Return msg
    End Function

    ''' <summary>
    ''' Thai counterpart of GetErrorMessageAMI, with the same normalization and HTTP fallback. Codes
    ''' that share one English text can have distinct Thai texts, such as 99701, 99702 and 99703, so
    ''' the two functions do not map one-to-one. Because the HTTP fallback still comes from
    ''' GetHttpStatus, those codes return English strings even here.
    ''' </summary>
    Public Shared Function GetErrorMessageAMI_Thai(ByVal returnCode As String) As String
        returnCode = FormatReturnCode(returnCode)
        Dim msg = ""

        Select Case returnCode
            Case "00000"
                msg = "การเชื่อมต่อปกติ"
            Case "00001"
                msg = "ไม่พบข้อมูลถัดไป"

            Case "00410"
                msg = "ไม่พบข้อมูลนำเข้า"
            Case "00815"
                msg = "ไม่พบข้อมูลที่ต้องการ"
            Case "00870"
                msg = "ไม่พบข้อมูลถัดไปหรือก่อนหน้า"

            Case "90001"
                msg = "เจ้าหน้าที่ยังไม่ได้เข้าสู่ระบบ"
            Case "90005"
                msg = "ปิดบริการ หรืออยู่นอกช่วงเวลาทำการ"
            Case "90007"
                msg = "ไม่มีสิทธิในการทำงาน"
            Case "90008"
                msg = "ใช้สิทธิในการตรวจสอบข้อมูลครบกำหนดแล้ว"
            Case "90009"
                msg = "บัตรสมาร์ทการ์ดไม่ถูกต้อง ไม่พบข้อมูล card_ctl"
            Case "90010"
                msg = "เซิร์ฟเวอร์ DOPA ไม่พร้อมใช้งาน หรือไม่มีสิทธิในการทำงาน"
            Case "90011"
                msg = "ข้อมูลที่ส่งมาตรวจสอบไม่ถูกต้อง"
            Case "90012"
                msg = "ใช้เวลาในการให้บริการมากกว่าที่กำหนดไว้"
            Case "90013"
                msg = "ยังไม่เปิดให้บริการหน่วยงานที่ร้องขอ"
            Case "90014"
                msg = "อยู่ระหว่างปรับปรุง"
            Case "90015"
                msg = "ไม่เปิดให้บริการ Linkage Center"
            Case "90016"
                msg = "ประชาชนยังไม่ได้เข้าสู่ระบบ"
            Case "90020"
                msg = "ไม่สามารถทำการค้นหาข้อมูลได้"
            Case "90021"
                msg = "ไม่สามารถแก้ไขรหัสลับได้"
            Case "90025"
                msg = "ไม่สามารถเพิ่มจำนวนการใช้งานได้"
            Case "90026"
                msg = "ไม่สามารถติดต่อฐานข้อมูลตรวจสอบสิทธิได้"
            Case "90027"
                msg = "ไม่สามารถจัดเก็บรหัสตรวจสอบข้อมูลได้"
            Case "90028"
                msg = "ไม่สามารถตรวจสอบฐานข้อมูลบัตรของผู้ใช้งานได้"
            Case "90029"
                msg = "ไม่สามารถจัดเก็บรหัสตรวจสอบข้อมูลได้"
            Case "90040"
                msg = "ไม่มีสิทธิในการทำงาน"
            Case "90043"
                msg = "ไม่มีสิทธิในการทำงาน หรืออยู่นอกช่วงเวลาทำการ"
            Case "90044"
                msg = "ไม่มีสิทธิในการทำงาน"
            Case "90045"
                msg = "เจ้าหน้าที่กรอกพินไม่ถูกต้อง"
            Case "90046"
                msg = "ไม่มีสิทธิในการทำงาน"
            Case "90048"
                msg = "เจ้าหน้าที่ยังไม่ได้เข้าสู่ระบบ หรือไม่มีสิทธิในการทำงาน"
            Case "90050"
                msg = "สิทธิในการตรวจสอบข้อมูลเป็นศูนย์"
            Case "90090"
                msg = "เจ้าหน้าที่กรอกพินไม่ถูกต้อง"

            Case "90500"
                msg = "ไม่พบข้อมูล"
            Case "91001"
                msg = "ไม่สามารถหาข้อมูล EDUCATION ได้"
            Case "91002"
                msg = "ไม่สามารถหาข้อมูล SOLDIRE ได้"


            Case "95001"
                msg = "เจ้าหน้าที่ยังไม่ได้ลงทะเบียนผู้ใช้งาน"
            Case "95002"
                msg = "บัตรที่เข้าสู่ระบบไม่ใช่บัตรล่าสุด"
            Case "95003"
                msg = "ค่า Y ที่ส่งมาตรวจสอบไม่ถูกต้อง"
            Case "95004"
                msg = "ไม่มีสิทธิใช้งานระบบ Linkage Center หรือรหัสหน่วยงานไม่ถูกต้อง"
            Case "95005"
                msg = "ไม่ระบุรหัสหน่วยงานเพื่อเข้าใช้งาน Linkage Center"
            Case "95010"
                msg = "หน่วยงานไม่มีสิทธิในการร้องขอข้อมูลไปยังเซอร์วิสปลายทาง"
            Case "95011"
                msg = "ไม่มีสิทธิในการร้องขอข้อมูลไปยังเซอร์วิสปลายทาง"
            Case "95012"
                msg = "ไม่พบเซอร์วิสที่ร้องขอข้อมูลในระบบ Linkage Center"
            Case "95013"
                msg = "ไม่สามารถร้องขอข้อมูลจาก Linkage Center ไปยังเซอร์วิสปลายทางได้"
            Case "95014"
                msg = "ไม่มีสิทธิในการร้องขอข้อมูลไปยังเซอร์วิสปลายทางด้วยสิทธิประชาชน"
            Case "95015"
                msg = "ไม่สามารถส่งข้อมูลได้เนื่องจากมีขนาดเกิน 64 KB"
            Case "95016"
                msg = "เซอร์วิสไม่รองรับการค้นหาข้อมูลด้วย 5000"
            Case "95017"
                msg = "เซอร์วิสไม่รองรับการค้นหาข้อมูลด้วย 6000"
            Case "95018"
                msg = "ข้อมูลที่ต้องการค้นหาไม่อยู่ในรูปแบบ URL Encode"

            Case "99301"
                msg = " ไม่สามารถตรวจสอบภาพใบหน้าคนต่างด้าวได้"
            Case "99304"
                msg = "ไม่พบภาพใบหน้าคนต่างด้าวในฐานข้อมูล"
            Case "99305"
                msg = "ไม่สามารถอ่านไฟล์ภาพใบหน้าคนต่างด้าวได้"
            Case "99701"
                msg = "ไม่พบข้อมูลการเปลี่ยนแปลงที่อยู่"
            Case "99702"
                msg = "ไม่พบข้อมูลการเปลี่ยนชื่อหรือนามสกุล"
            Case "99703"
                msg = "ไม่พบข้อมูลการเปลี่ยนแปลงสัญชาติ"
            Case "99706"
                msg = "ไม่สามารถเพิ่มจำนวนการใช้งานได้"
            Case "99707"
                msg = "ไม่พบข้อมูลชื่อภาษาอังกฤษ"

            Case "99801"
                msg = "ไม่ระบุค่าของบ้านเลขที่ และรหัสจังหวัด อำเภอ ตำบล"

            Case "99983"
                msg = "ไม่สามารถส่งภาพใบหน้าได้เนื่องจากมีขนาดเกิน 20 KB"
            Case "99989"
                msg = "ไม่สามารถตรวจสอบรายการบัตรได้"
            Case "99990"
                msg = "ตรวจสอบข้อมูลแถบแม่เหล็ก เลขควบคุม 2 ไม่ถูกต้อง"
            Case "99991"
                msg = "ไม่พบรายการบัตรก่อนหน้า/ถัดไปในฐานข้อมูล"
            Case "99992"
                msg = "ไม่พบรายการบัตรในฐานข้อมูล"
            Case "99993"
                msg = "ไม่สามารถอ่านไฟล์ภาพใบหน้าได้"
            Case "99994"
                msg = "ไม่พบภาพใบหน้าในฐานข้อมูล"
            Case "99995"
                msg = "ไม่สามารถตรวจสอบภาพใบหน้าได้"
            Case "99997"
                msg = "ไม่สามารถตรวจสอบเลขควบคุมได้"
            Case "99999"
                msg = "เจ้าหน้าที่ไม่ได้รับอนุญาตให้ใช้คำสั่งที่ระบุ"

            Case "101"
                msg = "ไม่สามารถติดต่อเซิร์ฟเวอร์ของกรมการปกครองได้"
            Case "107"
                msg = "ไม่สามารถติดต่อเซิร์ฟเวอร์ AMI Proxy ได้"
            Case "113"
                msg = "ตรวจพบข้อผิดพลาดในการรับข้อมูล"
            Case "115"
                msg = "ข้อมูลที่ได้รับมีขนาดใหญ่เกินกำหนด"
            Case "201"
                msg = "โหมดที่ไม่รู้จัก"

            Case "X0001"
                msg = "ไม่สามารถติดต่อเซิร์ฟเวอร์ AMI Proxy ได้"
            Case "X0002"
                msg = "ข้อมูลนำเข้าไม่ถูกต้องตามคำสั่งที่ระบุ"
            Case "X0003"
                msg = "ไม่สามารถติดต่อเซิร์ฟเวอร์ GovAMI ได้"
            Case "X0004"
                msg = "เจ้าหน้าที่ยังไม่ได้เข้าสู่ระบบ"
            Case "X0005"
                msg = "เจ้าหน้าที่ต้องเข้าสู่ระบบใหม่อีกครั้ง"
            Case "X0006"
                msg = "ข้อมูลนำเข้าของผู้รับบริการไม่ถูกต้อง"
            Case "X0007"
                msg = "เซิร์ฟเวอร์ GovAMI เกิดข้อผิดพลาด"

            Case "A0000"
                msg = "เจ้าหน้าที่กำลังดำเนินการเข้าสู่ระบบ"
            Case "A0001"
                msg = "เจ้าหน้าที่ออกจากระบบแล้ว"
            Case "A0002"
                msg = "ผู้รับบริการออกจากระบบแล้ว"
            Case "A0003"
                msg = "ผู้รับบริการกำลังดำเนินการเข้าสู่ระบบ"
            Case "A0004"
                msg = "ระบบกำลังเริ่มต้นการเชื่อมต่อ"

                'GovAMI Service
            Case "AX001"
                msg = "เจ้าหน้าที่เข้าสู่ระบบไม่สำเร็จ"
            Case "AX002"
                msg = "รหัสเลขไม่ถูกต้อง"
            Case "AX003"
                msg = "ข้อมูลนำเข้าไม่ถูกต้อง"
            Case "AX004"
                msg = "ผู้รับบริการเข้าสู่ระบบไม่สำเร็จ"
            Case "AX005"
                msg = "ผู้รับบริการยังไม่ได้เข้าสู่ระบบ"

            Case ""
                msg = "ไม่สามารถติดต่อเซิร์ฟเวอร์ AMI Proxy ได้"

            Case Else
                msg = GetHttpStatus(returnCode)
                ' Unmatched codes without HTTP text get a Thai prefix instead of "Error ",
                ' followed by the normalized code.
                If StringHelper.IsBlank(msg, "", True) Then msg = "ข้อผิดพลาด " & returnCode
        End Select

        Return msg
    End Function

    ''' <summary>
    ''' Recognizes thirteen HTTP statuses written as five characters, "00" plus the three-digit
    ''' status; for example, 00503 gives "HTTP 503 Service Unavailable". A bare 503 does not match,
    ''' because FormatReturnCode leaves three-character codes unchanged. Any unmatched code returns
    ''' an empty string, which the message functions test before using their generic text. All
    ''' thirteen codes are Unspecified in both the Center and Client arrays.
    ''' </summary>
    Public Shared Function GetHttpStatus(ByVal returnCode As String) As String
        ' Normalizes again so that direct callers get the same matching as the two message
        ' functions, which pass in a code they have already normalized.
        returnCode = FormatReturnCode(returnCode)
        Dim msg = ""

        Select Case returnCode
            Case "00204"
                msg = "HTTP 204 No Content"
            Case "00400"
                msg = "HTTP 400 Bad Request"
            Case "00401"
                msg = "HTTP 401 Unauthorized"
            Case "00403"
                msg = "HTTP 403 Forbidden"
            Case "00404"
                msg = "HTTP 404 Not Found"
            Case "00405"
                msg = "HTTP 405 Method Not Allowed"
            Case "00408"
                msg = "HTTP 408 Request Timeout"
            Case "00429"
                msg = "HTTP 429 Too Many Requests"
            Case "00500"
                msg = "HTTP 500 Internal Server Error"
            Case "00501"
                msg = "HTTP 501 Not Implemented"
            Case "00502"
                msg = "HTTP 502 Bad Gateway"
            Case "00503"
                msg = "HTTP 503 Service Unavailable"
            Case "00504"
                msg = "HTTP 504 Gateway Timeout"

            Case Else
                msg = ""
        End Select

        Return msg
    End Function

    Public Enum SessionState
        AgentNotAvailable
        AgentAvailable
        CitizenAvailable
    End Enum
    ''' <summary>
    ''' Chooses which arrays GetAvailableStatus consults. Center uses the center arrays, Agent uses
    ''' them and then the agent overrides, and Client uses the client arrays.
    ''' </summary>
    Public Enum AvailableMode
        Center
        Client
        Agent
    End Enum
    ''' <summary>
    ''' Result of GetAvailableStatus. A code in neither the available nor the unspecified array of a
    ''' mode is NotAvailable, so an unknown code is never reported as Unspecified.
    ''' </summary>
    Public Enum AvailableStatus
        Available
        NotAvailable
        Unspecified
    End Enum

    ''' <summary>
    ''' Classifies a return code for the given mode using exact-match Contains lookups, which
    ''' compare strings ordinally and case-sensitively. Center and Agent first apply the two center
    ''' arrays, and Agent then adjusts only codes the center step did not mark NotAvailable. Every
    ''' other mode value, Client included, takes the client arrays. For example, AX002 is
    ''' Unspecified for Center, NotAvailable for Agent and Unspecified for Client.
    ''' </summary>
    Public Shared Function GetAvailableStatus(returnCode As String, availableStatusMode As AvailableMode) As AvailableStatus
        ' Every path below assigns the result, so this starting value is always overwritten.
        Dim availableStatus As AvailableStatus = AvailableStatus.Unspecified
        ' Uses the same normalization as the message functions, so a zero-length code is
        ' classified as X0001, which is NotAvailable in every mode.
        returnCode = FormatReturnCode(returnCode)

        If availableStatusMode = AvailableMode.Center OrElse availableStatusMode = AvailableMode.Agent Then
            ' Available is tested first, so a code placed in both center arrays would be reported
            ' Available.
            If _CodeCenter_Available.Contains(returnCode) Then
                availableStatus = AvailableStatus.Available
            ElseIf _CodeCenter_Unspecified.Contains(returnCode) Then
                availableStatus = AvailableStatus.Unspecified
            Else
                availableStatus = AvailableStatus.NotAvailable
            End If

            If availableStatusMode = AvailableMode.Agent Then
                ' The agent overrides run only on Available or Unspecified center results, so a
                ' code missing from both center arrays stays NotAvailable even if an agent array
                ' lists it. All four agent codes sit in _CodeCenter_Unspecified, so each override
                ' takes effect.
                If availableStatus <> AvailableStatus.NotAvailable Then
                    ' The NotAvailable override is checked first, so a code placed in both agent
                    ' arrays would end up NotAvailable.
                    If _CodeAgent_NotAvailable.Contains(returnCode) Then
                        availableStatus = AvailableStatus.NotAvailable
                    ElseIf _CodeAgent_Available.Contains(returnCode) Then
                        availableStatus = AvailableStatus.Available
                    End If
                End If
            End If
        Else
            ' Client mode ignores the center and agent arrays entirely; for example, 90012 is
            ' Available here but NotAvailable for Center.
            If _CodeClient_Available.Contains(returnCode) Then
                availableStatus = AvailableStatus.Available
            ElseIf _CodeClient_Unspecified.Contains(returnCode) Then
                availableStatus = AvailableStatus.Unspecified
            Else
                availableStatus = AvailableStatus.NotAvailable
            End If
        End If

        Return availableStatus
    End Function

    ''' <summary>
    ''' Normalizes a return code before any lookup. It trims the code with StringHelper.TrimSpace,
    ''' turns a code that is then zero-length into X0001, and returns codes of every other length as
    ''' trimmed, with no padding or sign handling. So 115 and -1033 stay as written, and the arrays
    ''' and Case labels must list codes in that exact form.
    ''' </summary>
    Public Shared Function FormatReturnCode(returnCode As String) As String
        returnCode = StringHelper.TrimSpace(returnCode)

        ' Of the length cases, only the zero-length one changes the value.
        Select Case returnCode.Length
            Case 5
                If IsServerSide AndAlso Mid(returnCode, 1, 1) = "-" Then '-1033, -1251, -1722
                Else

                End If
            Case 3
                If IsServerSide Then 'number 115
                Else 'number 115

                End If
            Case 0
                ' X0001 is the code the message functions read as "Can't connect to AMI Proxy
                ' server", so an empty code is reported the same way as a failed proxy connection.
                returnCode = "X0001"
            Case Else
                If IsServerSide Then

                Else

                End If
        End Select

        Return returnCode
    End Function

End Class
