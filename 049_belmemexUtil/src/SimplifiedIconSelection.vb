Namespace belmemex.util

    ''' <summary>The icons of the simplified control panel's buttons.</summary>
    Public Enum SimplifiedIconSelection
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
        okay
        green_go
    End Enum

End Namespace
