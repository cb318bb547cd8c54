' Names the icons of the simplified control panel buttons. Each alias written as an earlier member
' shares that member's value, so Start, startTest and TEST_START all compare equal to begin_test.
' Converting a shared value to text yields one of its names, not necessarily the one that was
' used.
Namespace belmemex.util

    ''' <summary>The icons of the simplified control panel's buttons.</summary>
    Public Enum SimplifiedIconSelection
        ''' <summary>
        ''' Numbering starts at 0 and rises by one per member, so begin_test is 7 and exit is 17.
        ''' </summary>
        default_icon
        add_button
        remove_button
        arrow_up
        arrow_down
        arrow_left
        arrow_right
        begin_test
        stop_test
        retest
        save_button
        compose_message
        message_center
        faultzone
        go_back
        test_history
        test_selection
        [exit]
        ' The names the technology forms give the same icons.
        Up = arrow_up
        moveCursorUp = arrow_up
        Down = arrow_down
        moveCursorDown = arrow_down
        Forward = arrow_right
        Run = begin_test
        Start = begin_test
        Start_Test = begin_test
        startTest = begin_test
        BeginTestForm = begin_test
        TEST_BEGIN_TEST = begin_test
        TEST_START = begin_test
        [Stop] = stop_test
        stopTest = stop_test
        TEST_STOP = stop_test
        repeatTest = retest
        Save = save_button
        okay
        green_go
    End Enum

End Namespace
