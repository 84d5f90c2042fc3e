''' <summary>
''' Contract the host calls on a screen module; nothing here fixes the order of the calls.
''' </summary>
Public Interface IEmPrep

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '               Public Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' Binds the data of the screen.
    ''' </summary>
    Sub BindData()

    ''' <summary>
    ''' Sets the focus on the screen.
    ''' </summary>
    Sub SetFocus()

    ''' <summary>
    ''' Prepares the screen to close.
    ''' </summary>
    Sub PrepareToClose()

End Interface
