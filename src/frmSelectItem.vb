' Lets the user pick one of a group of radio buttons, and reports both the pick and how the dialog
' was closed. Checking a button stores its index in the group. OK clears the cancel flag and
' Cancel sets it, and each then closes the form.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmSelectItem
    Inherits System.Windows.Forms.Form
    Private m_bCancel As Boolean
    Private m_lSelectedItem As Integer
    Public ReadOnly Property Cancel() As Boolean
        Get
            Cancel = m_bCancel
        End Get
    End Property

    Public Property SelectedItem() As Integer
        Get
            SelectedItem = m_lSelectedItem
        End Get
        Set(ByVal Value As Integer)
            Dim optSel As System.Windows.Forms.RadioButton

            ' Matches on Tag, but checking the button raises CheckedChanged, which stores its
            ' group index, so the getter returns that index rather than the Tag.
            For Each optSel In optSelectItem
                If optSel.Tag = Value Then
                    optSel.Checked = True
                    Exit For
                End If
            Next optSel
            m_bCancel = True
        End Set
    End Property

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click

        m_bCancel = True
        Me.Close()
    End Sub

    Private Sub Form_Initialize_Renamed()

        m_bCancel = True
    End Sub

    Private Sub frmSelectItem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        With Me
            ' Centres the form on the primary screen by halving the spare width and height in
            ' twips, and changes only X and Y.
            .SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        End With
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        m_bCancel = False
        Me.Close()
    End Sub

    Private Sub optSelectItem_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSelectItem.CheckedChanged
        ' Unchecking the old button also raises this event, so the test keeps only the new one.
        If eventSender.Checked Then
            m_lSelectedItem = optSelectItem.GetIndex(eventSender)
        End If
    End Sub

End Class
