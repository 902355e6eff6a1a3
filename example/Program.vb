''' <summary> The host's part: signs a user in and opens a price form, or prints a price.
''' example form N USER | cus CUSCODE INVCODE | ven VENCODE INVCODE </summary>
Module Program
    Sub Main(ByVal args As String())
        Select Case args(0)
            Case "form"
                User.LoginInfo.UserName = args(2)
                Dim f As Form = CusVenPrice.Price.CreatePriceForm(CInt(args(1)))
                If f Is Nothing Then
                    Console.WriteLine("No such form: " & args(1))
                    Return
                End If
                Application.Run(f)
            Case "cus"
                Console.WriteLine(CusVenPrice.Price.getCusPrice(args(1), args(2)))
            Case "ven"
                Console.WriteLine(CusVenPrice.Price.getVenPrice(args(1), args(2)))
        End Select
    End Sub
End Module
