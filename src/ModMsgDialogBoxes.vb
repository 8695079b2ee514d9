' Shows the application's message boxes and Yes/No or Yes/No/Cancel questions through the Visual
' Basic MsgBox function, each wrapper choosing a fixed button set and icon. Every wrapper falls
' back to AppTitle when no caption is given, can add the flag that brings the box to the
' foreground, and pads the text with spaces to at least 180 characters, which widens the box. The
' question wrappers return the MsgBoxResult for the caller to compare with Yes, No or Cancel.
Option Explicit On

Module ModMsgDialogBoxes

    ''' <summary>
    ''' In Visual Basic, Nothing = "" is True, so both an omitted caption and a Nothing caption fall
    ''' back to AppTitle.
    ''' </summary>
    Public Sub ShowInfoMsgBox(ByVal pMessage As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True)
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.Information
        ' The style flags are separate bits, so adding them works like Or, but only while each
        ' flag is added once.
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        ' PadRight only extends shorter text: a 20-character message gets 160 trailing spaces, and
        ' text of 180 or more characters is left unchanged. A Nothing message throws before any
        ' box is shown.
        MsgBox(pMessage.PadRight(180, " "), mStyle, mCaption)
    End Sub

    Public Sub ShowWarningMsgBox(ByVal pMessage As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True)
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.Exclamation
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        MsgBox(pMessage.PadRight(180, " "), mStyle, mCaption)
    End Sub

    Public Sub ShowErrorMsgBox(ByVal pMessage As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True)
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.Critical
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        MsgBox(pMessage.PadRight(180, " "), mStyle, mCaption)
    End Sub

    ''' <summary>
    ''' Shows no icon, only the question and the Yes and No buttons.
    ''' </summary>
    Public Function YesNoResBox(ByVal pQuestion As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True) As MsgBoxResult
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.YesNo
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        Return MsgBox(pQuestion.PadRight(180, " "), mStyle, mCaption)
    End Function

    Public Function WarningYesNoResBox(ByVal pQuestion As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True) As MsgBoxResult
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.YesNo
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        ' Here the icon is added after the foreground flag. For example, YesNo (4) + Exclamation
        ' (48) = 52, and 65588 with the foreground flag.
        mStyle = mStyle + MsgBoxStyle.Exclamation
        Return MsgBox(pQuestion.PadRight(180, " "), mStyle, mCaption)
    End Function

    Public Function CriticalYesNoResBox(ByVal pQuestion As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True) As MsgBoxResult
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.YesNo
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        mStyle = mStyle + MsgBoxStyle.Critical
        Return MsgBox(pQuestion.PadRight(180, " "), mStyle, mCaption)
    End Function

    ''' <summary>
    ''' With Cancel available, the caller must also handle MsgBoxResult.Cancel, which pressing Esc
    ''' also returns.
    ''' </summary>
    Public Function YesNoCancelResBox(ByVal pQuestion As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True) As MsgBoxResult
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.YesNoCancel
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        Return MsgBox(pQuestion.PadRight(180, " "), mStyle, mCaption)
    End Function

    Public Function WarningYesNoCancelResBox(ByVal pQuestion As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True) As MsgBoxResult
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.YesNoCancel
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        mStyle = mStyle + MsgBoxStyle.Exclamation
        Return MsgBox(pQuestion.PadRight(180, " "), mStyle, mCaption)
    End Function

    Public Function CriticalYesNoCancelResBox(ByVal pQuestion As String, Optional ByVal pCaption As String = "", Optional ByVal pForeground As Boolean = True) As MsgBoxResult
        Dim mCaption As String = If(pCaption = "", AppTitle, pCaption)
        Dim mStyle As MsgBoxStyle = MsgBoxStyle.YesNoCancel
        If pForeground Then mStyle = mStyle + vbMsgBoxSetForeground
        ' YesNoCancel (3) + Critical (16) = 19, before the optional foreground flag.
        mStyle = mStyle + MsgBoxStyle.Critical
        Return MsgBox(pQuestion.PadRight(180, " "), mStyle, mCaption)
    End Function

End Module
