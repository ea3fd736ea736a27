''' <summary>
''' Text messages go out through the carrier's e-mail gateway; CellCarrier is the carrier an
''' employee picked. CellProviderManager lists the values 0 to 48 in this order.
''' </summary>
Partial Public Class TextMessage
    Public Enum CellCarrier
        ACSAlaska = 0
        Alltel = 1
        ATT = 2
        BellMobility = 3
        BellSouth = 4
        BlueCell = 5
        Cell1SE = 6
        Cell1USA = 7
        CelloneSF = 8
        Centurytel = 9
        Clearnet = 10
        CWJamaica = 11
        Dobson = 12
        EdgeWireless = 13
        HickoryTech = 14
        HoustonCellular = 15
        Mactel = 16
        MobileMyCingularCom = 17
        MobileMyCingularNet = 18
        MyCellular = 19
        MyCingularCom = 20
        MyCingularNet = 21
        MyCingularTextMessageCom = 22
        MyVZW = 23
        ondefor = 24
        PioneerenidCellular = 25
        PSCel = 26
        QWest = 27
        QWestMP = 28
        RogersPCS = 29
        SBCEmail = 30
        SpeedMemo = 31
        SprintPCS = 32
        Suncom1 = 33
        SunGram = 34
        SureWest = 35
        TelemigCelular = 36
        TeleTexto = 37
        Telus = 38
        TextTelus = 39
        Timnet = 40
        tmomail = 41
        tsttMobile = 42
        TypeTalkRuralCellular = 43
        UnistarUnifon = 44
        USCCTestMsg = 45
        VoiceStream = 46
        Verizon = 47
        VZPacifica = 48
    End Enum
End Class
