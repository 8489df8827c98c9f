''' <summary>
''' Enumeration for Headline.RowType
''' </summary>
Public Enum HeadlineRowType
    ''' <summary>
    ''' Simple is the only member. It is 0, the default for any unset value.
    ''' </summary>
    [Simple] = 0
End Enum
