' Example caller of GovAMI_Shared: prints the texts and availability of each return code given on
' the command line, and the smart-card texts for a code that is a whole number.
Imports GovAMI_Shared

Module Program

    Sub Main(ByVal args As String())
        Console.OutputEncoding = New Text.UTF8Encoding(False)
        For Each code In args
            Console.WriteLine("[" & code & "] FormatReturnCode: " & MessageHelper.FormatReturnCode(code))
            Console.WriteLine("  GetErrorMessageAMI: " & MessageHelper.GetErrorMessageAMI(code))
            Console.WriteLine("  GetErrorMessageAMI_Thai: " & MessageHelper.GetErrorMessageAMI_Thai(code))
            Console.WriteLine("  GetHttpStatus: " & MessageHelper.GetHttpStatus(code))
            For Each mode As MessageHelper.AvailableMode In [Enum].GetValues(GetType(MessageHelper.AvailableMode))
                Console.WriteLine("  GetAvailableStatus " & mode.ToString() & ": " & MessageHelper.GetAvailableStatus(code, mode).ToString())
            Next
            Dim number As Long
            If Long.TryParse(code, number) Then
                Console.WriteLine("  GetErrorMessageSMC: " & MessageHelper.GetErrorMessageSMC(number))
                Console.WriteLine("  GetErrorMessageSMC_Thai: " & MessageHelper.GetErrorMessageSMC_Thai(number))
            End If
        Next
    End Sub

End Module
