''' <summary>
''' Binds a value to an action so that a selectable item runs that action on its own value: Selected
''' calls the OnSelected hook, and the generic subclass implements it by passing its stored param to
''' the callback.
''' </summary>
Public MustInherit Class ItemSelectedListener
    Public Overridable Sub Selected()
        OnSelected()
    End Sub
    Protected MustOverride Sub OnSelected()
End Class

Public Class ItemSelectedCallback(Of T)
    Inherits ItemSelectedListener

    Private param As T

    Public Function GetParam() As T
        Return param
    End Function

    Private m_action As Callback, m_get_desc As GetDescription

    Public Sub New(ByVal param As T, ByVal action As Callback, Optional ByVal get_desc As GetDescription = Nothing)
        Me.param = param
        m_action = action
        m_get_desc = get_desc
    End Sub
    Public Delegate Sub Callback(ByVal param As T)
    Public Delegate Function GetDescription(ByVal param As T) As String

    Protected Overrides Sub OnSelected()
        m_action(param)
    End Sub
    ''' <summary>
    ''' Display text comes from the description delegate when one was given, otherwise from
    ''' param.ToString(), which needs a non-Nothing param.
    ''' </summary>
    Public Overrides Function ToString() As String
        If m_get_desc IsNot Nothing Then
            Return m_get_desc(param)
        End If
        Return param.ToString()
    End Function
End Class
