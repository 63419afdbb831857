' Wraps a raw window handle as an IWin32Window so Windows Forms dialogs can use it as owner.
Imports System.Windows.Forms

Public Class WindowWrapper
    Implements IWin32Window

    Private _hWnd As IntPtr
    Public Sub New(ByVal handle As IntPtr)
        _hWnd = handle
    End Sub

    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hWnd
        End Get
    End Property
End Class
