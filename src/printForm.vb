' Builds a printable Crystal report for one myPeople record. The constructor copies the record's
' fields into named report parameters, turns ID numbers into dashed groups and hands the document
' to the viewer. When the form closes, the same document is taken back from the viewer, closed and
' disposed.
Imports CrystalDecisions.CrystalReports.Engine
Public Class printForm

    Public Sub New(ByVal p As myPeople)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim crptDoc As New RENROZA.CrystalReport2()
        crptDoc.Load("CrystalReport2.rpt")

        ' A zero ID prints as an all-zero dashed placeholder. Otherwise the ID must have at least
        ' 13 characters, split 1-4-5-2-1, so "1234567890123" becomes "1-2345-67890-12-3"; a
        ' shorter one makes Substring throw.
        If p.peopleId = 0 Then
            crptDoc.SetParameterValue("peopleId", "0-0000-00000-00-0")
        Else
            crptDoc.SetParameterValue("peopleId", p.peopleId.Substring(0, 1) + "-" + p.peopleId.Substring(1, 4) + "-" + p.peopleId.Substring(5, 5) + "-" + p.peopleId.Substring(10, 2) + "-" + p.peopleId.Substring(12, 1))
        End If

        ' Title and first name are joined with no space between them, and only a space separates
        ' the last name.
        crptDoc.SetParameterValue("Name", p.titleName + p.firstName + " " + p.lastName)
        crptDoc.SetParameterValue("titleName", p.titleName)
        crptDoc.SetParameterValue("firstName", p.firstName)
        crptDoc.SetParameterValue("lastName", p.lastName)
        crptDoc.SetParameterValue("genderDesc", p.genderDesc)
        crptDoc.SetParameterValue("birthDay", p.dateOfBirth)
        crptDoc.SetParameterValue("ddOfMoveIn", p.ddOfMoveIn)
        crptDoc.SetParameterValue("mmOfMoveIn", p.mmOfMoveIn)
        crptDoc.SetParameterValue("yyyyOfMoveIn", p.yyyyOfMoveIn)
        crptDoc.SetParameterValue("ownerStatusDesc", p.ownerStatusDesc)
        crptDoc.SetParameterValue("nationalityDesc", p.nationalityDesc)

        crptDoc.SetParameterValue("fatherPersonalID", p.fatherPersonalID)

        crptDoc.SetParameterValue("fatherName", p.fatherName)
        crptDoc.SetParameterValue("fatherNationalityDesc", p.fatherNationalityDesc)

        ' Parent IDs use the same zero placeholder and 1-4-5-2-1 grouping as the person's own ID.
        If p.fatherPersonalID = 0 Then
            crptDoc.SetParameterValue("fatherPersonalID", "0-0000-00000-00-0")
        Else
            crptDoc.SetParameterValue("fatherPersonalID", p.fatherPersonalID.Substring(0, 1) + "-" + p.fatherPersonalID.Substring(1, 4) + "-" + p.fatherPersonalID.Substring(5, 5) + "-" + p.fatherPersonalID.Substring(10, 2) + "-" + p.fatherPersonalID.Substring(12, 1))
        End If

        If p.motherPersonalID = 0 Then
            crptDoc.SetParameterValue("motherPersonalID", "0-0000-00000-00-0")
        Else
            crptDoc.SetParameterValue("motherPersonalID", p.motherPersonalID.Substring(0, 1) + "-" + p.motherPersonalID.Substring(1, 4) + "-" + p.motherPersonalID.Substring(5, 5) + "-" + p.motherPersonalID.Substring(10, 2) + "-" + p.motherPersonalID.Substring(12, 1))
        End If

        crptDoc.SetParameterValue("motherName", p.motherName)
        crptDoc.SetParameterValue("motherNationalityDesc", p.motherNationalityDesc)

        crptDoc.SetParameterValue("statusOfPersonDesc", p.statusOfPersonDesc)
        crptDoc.SetParameterValue("address", p.address)
        crptDoc.SetParameterValue("houseTypeDesc", p.houseTypeDesc)
        ' The house ID is split 4-6-1 with no zero check, so it needs at least 11 characters, and
        ' "12345678901" becomes "1234-567890-1".
        crptDoc.SetParameterValue("houseID", p.houseID.Substring(0, 4) + "-" + p.houseID.Substring(4, 6) + "-" + p.houseID.Substring(10, 1))
        crptDoc.SetParameterValue("rcodeDesc", p.rcodeDesc)
        crptDoc.SetParameterValue("getByOfficer", p.getByOfficer)
        crptDoc.SetParameterValue("getDate", p.getGetDate)
        ' Every parameter is set before the viewer receives the document, and Refresh then redraws
        ' the report with those values.
        Me.CrystalReportViewer1.ReportSource = crptDoc
        Me.CrystalReportViewer1.Refresh()


    End Sub

    Private Sub printForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub printForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The constructor keeps the document only in a local variable, so the viewer's
        ' ReportSource is the one handle left for closing and disposing it here.
        Dim crptDoc As ReportDocument = Me.CrystalReportViewer1.ReportSource
        crptDoc.Close()
        crptDoc.Dispose()
    End Sub
End Class
