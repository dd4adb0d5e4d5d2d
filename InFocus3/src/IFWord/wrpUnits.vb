' Defines one Word unit, Story, with the numeric value 6.
Namespace IFWord
Public Enum wrpUnits
    Story = 6
End Enum
End Namespace
