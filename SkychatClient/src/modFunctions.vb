Imports Microsoft.VisualBasic

Module modFunctions

    Public Sub AddChat(ByVal ParamArray saElements() As Object)
        'This sub handles the adding of color to the rtbChat-text
        'In every richtextbox, there are colored and normal text mixed
        'To add a colored text (so a text in a specific color), a plain string with the color is needed
        'Also, after adding the text, the offset (the selection in the text) must be set to the end of the textbox

        ' Mono colours only selected text, so each piece is selected again once inserted.
        Dim iStart As Integer
        With form.rtbChat
            'Start at the end of the string
            .SelectionStart = Len(.Text)
            iStart = .SelectionStart
            ' A zero length makes SelectedText insert at the end instead of replacing text.
            .SelectionLength = 0

            'Darkgrey date&time
            .SelectionColor = Color.DarkGray
            .SelectedText = "[" & TimeOfDay & "] "
            .Select(iStart, Len(.Text) - iStart)
            .SelectionColor = Color.DarkGray

            'Reset selection to end of string
            .SelectionStart = Len(.Text)
        End With

        Dim iCount As Integer
        ' Elements come as color, text pairs. An odd count makes iCount + 1 exceed UBound.
        For iCount = LBound(saElements) To UBound(saElements) Step 2
            'Add selected color to string
            With form.rtbChat
                'Start at the end of the string
                .SelectionStart = Len(.Text)
                iStart = .SelectionStart
                .SelectionLength = 0
                .SelectionColor = saElements(iCount)
                ' True is -1 in VB, so -2 * True gives 2 and appends CrLf only after the last
                ' pair's text. Otherwise Left$ takes 0 characters. With four elements UBound is 3,
                ' so iCount 2 ends the line and iCount 0 doesn't.
                .SelectedText = saElements(iCount + 1) & Left$(ControlChars.CrLf, -2 * (iCount + 1 = UBound(saElements)))
                .Select(iStart, Len(.Text) - iStart)
                .SelectionColor = saElements(iCount)
                'Reset selection to end of string
                .SelectionStart = Len(.Text)
            End With
        Next iCount
        form.rtbChat.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Reads the shared fields, so callers set both before each invoke.
    ''' </summary>
    Public Sub AddChatInvoke()
        'This sub is needed since multiple threads (server, itself -gui management) are involved
        'Because of that, some methods have to be marshalled into the frmMain, which is the GUI thread
        'If you want to, you can modify it so you pass the invoke-method as one of the Sub-params
        AddChat(AddChatColor, AddChatText)
        AddChatText = Nothing
    End Sub

    Public Sub WindowVisible()
        form.Panel1.Visible = False
        form.rtbChat.Visible = True
        form.lvchannel.Visible = True
        form.txtSend.Visible = True
        form.lblInfo.Visible = False
    End Sub

    Sub InfoChange()
        form.lblInfo.Text = InfoMsg
    End Sub

    Sub AUTHKEY()
        form.txtKey.Enabled = True
    End Sub

End Module
