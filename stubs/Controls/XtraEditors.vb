' Stand-in for DevExpress XtraEditors (form, message box, button, label, check box): only the members this program calls.
Imports System.ComponentModel

Namespace DevExpress.Utils
    Public Class AppearanceOptions
        Public Property UseFont As Boolean
    End Class

    ' Font reads and writes the owning control's Font.
    Public Class AppearanceObject
        Private ReadOnly owner As Control
        Public ReadOnly Property Options As New AppearanceOptions

        Friend Sub New(o As Control)
            owner = o
        End Sub

        ''' <summary>
        ''' The setter writes the owning control's Font whatever Options.UseFont holds, and UseFont
        ''' is only stored; in DevExpress an appearance font is applied only while Options.UseFont
        ''' is True.
        ''' </summary>
        Public Property Font As Font
            Get
                Return owner.Font
            End Get
            Set(v As Font)
                owner.Font = v
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    Public Class XtraForm : Inherits Form
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject(Me)
    End Class

    Public Class SimpleButton : Inherits Button
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject(Me)
    End Class

    Public Class LabelControl : Inherits Label
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject(Me)
    End Class

    Public Class CheckEdit : Inherits CheckBox
        Public ReadOnly Property Properties As New CheckEditProperties(Me)
    End Class

    Public Class CheckEditProperties
        Implements ISupportInitialize
        Private ReadOnly owner As CheckEdit
        Public ReadOnly Property Appearance As DevExpress.Utils.AppearanceObject

        Friend Sub New(o As CheckEdit)
            owner = o : Appearance = New DevExpress.Utils.AppearanceObject(o)
        End Sub

        Public Property Caption As String
            Get
                Return owner.Text
            End Get
            Set(v As String)
                owner.Text = v
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' Shows a normal MessageBox. TestAnswer, when set (by tests only), answers instead with nothing shown.
    Public Class XtraMessageBox
        Public Shared Property TestAnswer As Func(Of String, DialogResult)

        Public Shared Function Show(text As String) As DialogResult
            Return Ask(Nothing, text, "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return Ask(Nothing, text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return Ask(Nothing, text, caption, buttons, icon, defaultButton)
        End Function

        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return Ask(owner, text, caption, buttons, icon, MessageBoxDefaultButton.Button1)
        End Function

        Private Shared Function Ask(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, def As MessageBoxDefaultButton) As DialogResult
            If TestAnswer IsNot Nothing Then Return TestAnswer(text)
            Return MessageBox.Show(owner, text, caption, buttons, icon, def)
        End Function
    End Class
End Namespace
