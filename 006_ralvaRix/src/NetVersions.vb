''' <summary>
''' The .NET versions that Cls_NetCom.IsGacAvailable (gacVer) and Cls_NetCom.IsAvailable (netVer)
''' take as their Integer vType.
''' </summary>
Public Enum gacVer
    NET2 = 2
End Enum

Public Enum netVer
    NET4 = 4
End Enum
