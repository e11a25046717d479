''' <summary>
''' Result of the last reading of an input (ComResult): 0 is a good reading, a negative value an error.
''' </summary>
Public Enum enumComResult
    OK = 0
End Enum
