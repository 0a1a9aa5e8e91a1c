''' <summary>
''' Keys of the result grid's data columns, taken from the same look-ups as the columns that
''' InitializeLayout creates.
''' </summary>
Friend NotInheritable Class MyConstants
    Friend Shared ReadOnly BITMAP_COL_NAME As String = ResourceStrings.StringLookup.GetString(13146)
    Friend Shared ReadOnly ACTION_TYPE_COL_NAME As String = ResourceStrings.StringLookup.GetString(13162)
    Friend Shared ReadOnly SOLUTION_COL_NAME As String = ResourceStrings.StringLookup.GetString(13180)
    Friend Shared ReadOnly COMMENTS_COL_NAME As String = ResourceStrings.StringLookup.GetString(568)
End Class

''' <summary>
''' The camera button's column and the column under it.
''' </summary>
Friend NotInheritable Class MyResultsConstants
    Friend Shared ReadOnly RESULTS_BITMAP_COL_NAME As String = ResourceStrings.StringLookup.GetString(13198)
    Friend Shared ReadOnly RESULTS_LINES_COL_NAME As String = ResourceStrings.StringLookup.GetString(13218)
End Class

''' <summary>
''' The validation status; Error and Stopped are other names for Stop.
''' </summary>
Public Enum LoadPhase
    Ok
    Warning
    [Stop]
    [Error] = [Stop]
    Stopped = [Stop]
End Enum
