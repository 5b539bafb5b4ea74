' Stand-in for the Crystal Reports runtime, a renderer that is not rebuilt here: a report keeps
' the parameter values it is given until it is closed (the report file it loads is not read), and
' the viewer's Refresh shows each parameter with its value as text.

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits ComponentModel.Component

        Friend ReadOnly ParameterValues As New Dictionary(Of String, Object)

        Public Sub Load(filename As String)
        End Sub

        ''' <summary>Closes the loaded report: its parameter values are gone.</summary>
        Public Sub Close()
            ParameterValues.Clear()
        End Sub

        Public Sub SetParameterValue(name As String, value As Object)
            ParameterValues(name) = value
        End Sub
    End Class

    Public Class ReportClass
        Inherits ReportDocument
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits Panel

        Private ReadOnly page As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical}

        Public Property ActiveViewIndex As Integer
        Public Property ReportSource As Object

        Public Sub New()
            Controls.Add(page)
        End Sub

        Public Overrides Sub Refresh()
            Dim lines As New List(Of String)
            Dim report = TryCast(ReportSource, CrystalReports.Engine.ReportDocument)
            If report IsNot Nothing Then
                For Each p In report.ParameterValues
                    lines.Add(p.Key & ": " & Convert.ToString(p.Value).Replace(vbNullChar, ""))
                Next
            End If
            page.Text = String.Join(Environment.NewLine, lines)
            MyBase.Refresh()
        End Sub
    End Class

End Namespace
