Module Structures
    ''' <summary>
    ''' NotSet is zero, the default of an unset variable.
    ''' </summary>
    Public Enum ViewType
        CNState = 1
        Log2Ratio = 2
        LOH = 3
        SmoothSignal = 4
        AlleleDifference = 5
        NotSet = 0
    End Enum

    Public Structure Fields
        Dim success As Boolean
        Dim HasSNPs As Boolean
        Dim probeset As Int32
        Dim chromosome As Int32
        Dim ChromosomePosition As Int32
        Dim CNstate As Int32
        Dim Log2Ratio As Int32
        Dim SmoothSignal As Int32
        Dim LOH As Int32
        Dim AlleleDifference As Int32
        Dim RSName As Int32

        ''' <summary>
        ''' Sets the value columns to -1, while success, HasSNPs, probeset, chromosome and
        ''' ChromosomePosition keep their values.
        ''' </summary>
        Sub SetValues()

            CNstate = -1
            Log2Ratio = -1
            SmoothSignal = -1
            LOH = -1
            AlleleDifference = -1
            RSName = -1

        End Sub

    End Structure
End Module
