Public Class PickPackEnums
    ''' <summary>
    ''' Values are explicit and skip 4, so don't assume the members are contiguous or renumber them.
    ''' </summary>
    Enum CarrierTypesEnum
        UPS = 0
        FedEx = 1
        DHL = 2
        USPS = 3
        USPSstamps = 5
    End Enum

    Public Enum AutoShipEnum
        NoAutoShip = 0
        AutoShipWithWeight = 1
        AutoShipWithWeightAndSize = 2
    End Enum

    Public Enum StdPackCubeUsageEnum
        DoNotUse = 0                'do not use Standard pack/cube
        CartonContents = 1          'cube per carton
        PalletContents = 2          'cube per pallet
        QtyDefault = 3              'when carton is not entered ... use item Std Pack Qty
        QtyDefaultPlusAdvanceCarton = 4
        QtyDefaultPlusAdvancePallet = 5
    End Enum

    Enum packageTypes
        Carton = 0
        Pallet = 1
    End Enum

    Enum InsuranceTypeEnum
        Standard = 0
        TotalOrderLinePrice = 1
        TotalOrderLineCost = 2
    End Enum

    ''' <summary>
    ''' Starts at 1, so an unset field (0) matches no member; handle that case before a Select Case.
    ''' </summary>
    Enum FreightOptionEnum
        FreightPrompt = 1
        FreightNever = 2
        FreightAlways = 3
    End Enum

    Enum PartialShipOrderEnum
        None = 0
        Hard = 1 'require pick qty = ship qty 
        Soft = 2  'allow shortages
    End Enum

End Class
