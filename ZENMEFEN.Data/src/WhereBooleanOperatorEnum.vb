''' <summary>
''' Lists two members, AND and OR, for joining conditions with a boolean operator.
''' </summary>
Public Enum WhereBooleanOperatorEnum
    [AND]
    [OR]
End Enum
