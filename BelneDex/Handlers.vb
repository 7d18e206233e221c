Option Strict Off
Option Explicit On

''' <summary>
''' Attach one handler to every control of a control array built at run time (CntMake.*ARM), as
''' the designer's Handles clauses would for fixed controls.
''' </summary>
Module Handlers
    Public Sub ControlCheckStateChanged(ByVal ctrls As CheckBox(), ByVal h As EventHandler)
        For Each c As CheckBox In ctrls
            AddHandler c.CheckStateChanged, h
        Next
    End Sub

    Public Sub ControlLeave(ByVal ctrls As Control(), ByVal h As EventHandler)
        For Each c As Control In ctrls
            AddHandler c.Leave, h
        Next
    End Sub

    Public Sub ControlEnter(ByVal ctrls As Control(), ByVal h As EventHandler)
        For Each c As Control In ctrls
            AddHandler c.Enter, h
        Next
    End Sub

    Public Sub ControlKeyPress(ByVal ctrls As Control(), ByVal h As KeyPressEventHandler)
        For Each c As Control In ctrls
            AddHandler c.KeyPress, h
        Next
    End Sub

    Public Sub ControlMouseUp(ByVal ctrls As Control(), ByVal h As MouseEventHandler)
        For Each c As Control In ctrls
            AddHandler c.MouseUp, h
        Next
    End Sub

    ''' <summary>MouseDoubleClick, so the handler gets the MouseEventArgs it takes.</summary>
    Public Sub ControlDoubleClick(ByVal ctrls As Control(), ByVal h As MouseEventHandler)
        For Each c As Control In ctrls
            AddHandler c.MouseDoubleClick, h
        Next
    End Sub
End Module
