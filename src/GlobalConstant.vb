''' <summary>
''' Integer codes for move-table operations, for table-ordering display modes, and a customer-count
''' limit.
''' </summary>
Module GlobalConstant


    '==== Move Table Type ============================================================================================
    Friend Const MOVETABLETYPE_CHANGETABLE As Integer = 1
    ''' <summary>
    ''' The four move types are 1 to 4 and all distinct, so a single selected value identifies one
    ''' operation.
    ''' </summary>
    Friend Const MOVETABLETYPE_COMBINETABLE As Integer = 2
    Friend Const MOVETABLETYPE_MOVEORDER As Integer = 3
    Friend Const MOVETABLETYPE_SPLITCOMBINETABLE As Integer = 4

    '==== Display Ordering Table ============================================================================================
    Friend Const ORDERINGTABLE_TABLENUMBERNAME As Integer = 0
    ''' <summary>
    ''' The ordering modes start at 0, unlike the move types, which start at 1.
    ''' </summary>
    Friend Const ORDERINGTALBE_STARTTIMEOPENTIME As Integer = 1

    Friend Const MAXNOOFCUSTOMER As Integer = 20000

End Module
