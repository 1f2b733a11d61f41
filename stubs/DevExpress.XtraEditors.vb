' Stand-in for the DevExpress WinForms controls (XtraGrid / XtraEditors), which are not served here,
' built on plain Windows Forms. This file: the DateEdit date box and its editor settings.

Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Enum BorderStyles
        [Default]
        Simple
    End Enum

    Public Class EditorButton
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public ReadOnly Property Kind As ButtonPredefines
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    ' The settings a DateEdit keeps; the date box itself always shows its drop-down button.
    Public Class DateEditProperties
        Implements ISupportInitialize

        Public Property AllowNullInput As DefaultBoolean = DefaultBoolean.Default
        Public ReadOnly Property Buttons As New List(Of EditorButton)
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject
        Public ReadOnly Property AppearanceDropDown As New AppearanceObject
        Public ReadOnly Property AppearanceDropDownHeader As New AppearanceObject
        Public ReadOnly Property AppearanceFocused As New AppearanceObject

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' A date box showing the date in the current culture's short form (dd/MM/yyyy under pt-BR).
    Public Class DateEdit
        Inherits DateTimePicker

        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub

        Public ReadOnly Property Properties As New DateEditProperties

        ' With True, Enter moves the focus to the next control.
        Public Property EnterMoveNextControl As Boolean

        Public Property DateTime As Date
            Get
                Return Value
            End Get
            Set(value As Date)
                Me.Value = value
            End Set
        End Property

        ' Nothing or DBNull leaves the date as it is (the forms never allow an empty date).
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                If value IsNot Nothing AndAlso Not IsDBNull(value) Then Me.Value = CDate(value)
            End Set
        End Property

        ' The date in the current culture's short form; setting a date text sets the date, other
        ' text is ignored.
        Public Overrides Property Text As String
            Get
                Return Value.ToShortDateString()
            End Get
            Set(value As String)
                Dim d As Date
                If Date.TryParse(value, d) Then Me.Value = d
            End Set
        End Property

        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            If keyData = Keys.Enter AndAlso EnterMoveNextControl Then
                Dim container As Control = If(FindForm(), Parent)
                If container IsNot Nothing Then container.SelectNextControl(Me, True, True, True, True)
                Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function
    End Class

End Namespace
