''' <summary>
''' Members carry no explicit values, so their integers follow declaration order, from colText = 0
''' to colFileName = 5.
''' </summary>
Public Enum SortColType
    colText
    colDate
    colInteger
    colDouble
    colBoolean
    colFileName
End Enum


Public Enum StringCase
    Sentence
    Title
    Lower
    Upper
    Toggle
    None
End Enum

Public Enum dtStringPrivacyFormat
    vFull
    vPublic
    vMembers
End Enum
