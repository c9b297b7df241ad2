''' <summary>
''' Converts between an amount without and with a percentage surcharge of mdecBUDUMIP percent. Each
''' direction computes the surcharge, passes it through mcls4Out5in with the type and digit
''' settings, and adds or subtracts the returned value.
''' </summary>
Public Class mcls歩積み
    Public mintInType As Integer          '１()
    Public mintInKeta As Integer          '１()
    Public mdecBUDUMIP As Decimal           '３()
    Public mintInHandanKeta As Integer = 0
    Public mdecBUDUMIOutData As Decimal   '１()
    Public mdecBUDUMIInData As Decimal    '１()
    Private mobj4Out5In As New mcls4Out5in
    Public Sub subBUDUMIIN()

        Dim mdec仮想歩積 As Decimal

        mdec仮想歩積 = mdecBUDUMIOutData * mdecBUDUMIP / 100

        With mobj4Out5In
            .mdecInData = mdec仮想歩積
            .mintInType = mintInType
            .mintInKETA = mintInKeta
            .mintInHandanKeta = mintInHandanKeta
            .sub4Out5In()

            mdec仮想歩積 = .mdecOutData

        End With
        mdecBUDUMIInData = mdecBUDUMIOutData + mdec仮想歩積

    End Sub
    Public Sub subBUDUMIOut()

        Dim mdec仮想歩積 As Decimal

        ' The surcharge is taken out of the gross: mdecBUDUMIP = 10 and 110 give 10, then 100.
        mdec仮想歩積 = mdecBUDUMIInData * mdecBUDUMIP / (100 + mdecBUDUMIP)

        With mobj4Out5In
            .mdecInData = mdec仮想歩積
            .mintInType = mintInType
            .mintInKETA = mintInKeta
            .mintInHandanKeta = mintInHandanKeta
            .sub4Out5In()

            mdec仮想歩積 = .mdecOutData

        End With
        mdecBUDUMIOutData = mdecBUDUMIInData - mdec仮想歩積
    End Sub
End Class
