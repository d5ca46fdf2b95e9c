''' <summary>
''' A month-picker dialog that turns the ticked month check boxes into one uppercase string such as
''' "JANUARY | MARCH" in SelectedMonths. In modify mode the constructor stores an incoming string of
''' that form, and when the form is shown each check box whose month is named in it is ticked. OK
''' rebuilds the string from the boxes and closes the dialog with DialogResult.OK only when at least
''' one month is ticked.
''' </summary>
Public Class MonthSelectionForm

    ''' <summary>
    ''' sDate is read only in modify mode, so it must not be Nothing then.
    ''' </summary>
    Public Sub New(ByVal bIsModify As Boolean, ByVal sDate As String)
        MyBase.New()

        InitializeComponent()

        bIsModifyMode = bIsModify

        If bIsModifyMode = True Then
            ' One trailing space is dropped: "JANUARY | MARCH " becomes "JANUARY | MARCH", and any
            ' second trailing space stays.
            SelectedMonths = IIf(sDate.EndsWith(" "), Mid(sDate, 1, Len(sDate) - 1), sDate)
        End If

    End Sub

    ''' <summary>
    ''' The caller reads this after an OK result; the separator is exactly " | ".
    ''' </summary>
    Public SelectedMonths As String = ""
    Private bIsModifyMode As Boolean
#Region " Private Methods "

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

      GetSelectedMonths()

      ' With no month ticked the dialog result is left unset, so the form stays open for another
      ' try.
      If SelectedMonths = "" Then
        MsgBox("Invalid monthly task. Ensure one or more months are checked.", MsgBoxStyle.Exclamation, DatabaseManager.ApplicationTitle)
      Else
        Me.DialogResult = DialogResult.OK
      End If

    End Sub

    ''' <summary>
    ''' Months are appended in calendar order whatever order they were ticked in, and each one is
    ''' followed by " | ".
    ''' </summary>
    Private Sub GetSelectedMonths()

      SelectedMonths = ""

      If JanuaryCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & JanuaryCheckBox.Text & " | "
      End If

      If FebruaryCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & FebruaryCheckBox.Text & " | "
      End If

      If MarchCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & MarchCheckBox.Text & " | "
      End If

      If AprilCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & AprilCheckBox.Text & " | "
      End If

      If MayCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & MayCheckBox.Text & " | "
      End If

      If JuneCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & JuneCheckBox.Text & " | "
      End If

      If JulyCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & JulyCheckBox.Text & " | "
      End If

      If AugustCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & AugustCheckBox.Text & " | "
      End If

      If SeptemberCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & SeptemberCheckBox.Text & " | "
      End If

      If OctoberCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & OctoberCheckBox.Text & " | "
      End If

      If NovemberCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & NovemberCheckBox.Text & " | "
      End If

      If DecemberCheckBox.Checked = True Then
        SelectedMonths = SelectedMonths & DecemberCheckBox.Text & " | "
      End If

      ' Removes the last separator: "January | March | " becomes "January | March".
      If SelectedMonths.EndsWith(" | ") Then
        SelectedMonths = Mid(SelectedMonths, 1, Len(SelectedMonths) - 3)
      End If

      ' Strips the "&" that marks a WinForms access key in a check box caption, so "&March"
      ' becomes "March". It is then uppercased to match the names SetMonths looks for.
      SelectedMonths = Replace(SelectedMonths, "&", "")
      SelectedMonths = UCase(SelectedMonths)

    End Sub

    ''' <summary>
    ''' Matching is exact and case-sensitive, and tokens that name no month are ignored.
    ''' </summary>
    Private Sub SetMonths()

      'SET ALL THE CONTROL TO FALSE
      JanuaryCheckBox.Checked = False
      FebruaryCheckBox.Checked = False
      MarchCheckBox.Checked = False
      AprilCheckBox.Checked = False
      MayCheckBox.Checked = False
      JuneCheckBox.Checked = False
      JulyCheckBox.Checked = False
      AugustCheckBox.Checked = False
      SeptemberCheckBox.Checked = False
      OctoberCheckBox.Checked = False
      NovemberCheckBox.Checked = False
      DecemberCheckBox.Checked = False

      Dim i As Integer
      ' An empty string splits into one empty token, which matches no month and leaves every box
      ' unticked.
      Dim arrMonth() As String = Split(SelectedMonths, " | ")

      For i = 0 To UBound(arrMonth)

        Select Case arrMonth(i).ToString()
          Case "JANUARY"
            JanuaryCheckBox.Checked = True
          Case "FEBRUARY"
            FebruaryCheckBox.Checked = True
          Case "MARCH"
            MarchCheckBox.Checked = True
          Case "APRIL"
            AprilCheckBox.Checked = True
          Case "MAY"
            MayCheckBox.Checked = True
          Case "JUNE"
            JuneCheckBox.Checked = True
          Case "JULY"
            JulyCheckBox.Checked = True
          Case "AUGUST"
            AugustCheckBox.Checked = True
          Case "SEPTEMBER"
            SeptemberCheckBox.Checked = True
          Case "OCTOBER"
            OctoberCheckBox.Checked = True
          Case "NOVEMBER"
            NovemberCheckBox.Checked = True
          Case "DECEMBER"
            DecemberCheckBox.Checked = True
        End Select

      Next i

    End Sub

    ''' <summary>
    ''' Handles Shown, not Load, and runs after the constructor has stored SelectedMonths.
    ''' </summary>
    Private Sub SelectMonths_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

      If bIsModifyMode = True Then
        SetMonths()
      End If

    End Sub

#End Region

End Class
