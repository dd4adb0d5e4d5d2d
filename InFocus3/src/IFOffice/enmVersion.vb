' Defines one Office release per major version number, 9 through 11.
Namespace IFOffice
Public Enum enmVersion
    Office2000 = 9
    OfficeXP = 10
    Office2003 = 11
End Enum
End Namespace
