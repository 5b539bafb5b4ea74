Imports MySql.Data.MySqlClient
''' <summary>
''' Holds one resident's registration record for printing. Every value is a String stored without
''' checks, so formats such as ID length are enforced only where the values are used, as in
''' printForm.
''' </summary>
Public Class myPeople
    ''' <summary>
    ''' Expected as 13 digits, which printForm prints in groups of 1-4-5-2-1. For example,
    ''' 1234567890123 prints as 1-2345-67890-12-3. printForm also compares this value with 0 as a
    ''' number, so it must hold digits, and an all-zero value prints as 0-0000-00000-00-0.
    ''' </summary>
    Private m_peopleId As String
    ''' <summary>
    ''' The title is held as four separate values: code, description, name and sex. No property here
    ''' derives one from another, so a caller that changes the code must also set the matching text
    ''' values itself.
    ''' </summary>
    Private m_titleCode As String
    Private m_titleDesc As String
    ''' <summary>
    ''' printForm puts this directly before firstName with no space between them, so any separator
    ''' the title needs must already be part of the value.
    ''' </summary>
    Private m_titleName As String
    ''' <summary>
    ''' This value sits alongside genderCode and genderDesc, but nothing in the class compares them.
    ''' A title whose sex differs from the gender is stored without complaint.
    ''' </summary>
    Private m_titleSex As String
    ''' <summary>
    ''' First, middle and last name are kept as three independent values, and no combined full name
    ''' is built here. A middleName left unset stays Nothing.
    ''' </summary>
    Private m_firstName As String
    Private m_middleName As String
    Private m_lastName As String
    ''' <summary>
    ''' The code and description pairs in this class are set independently. Changing genderCode does
    ''' not change genderDesc, so both must come from the same lookup row.
    ''' </summary>
    Private m_genderCode As String
    Private m_genderDesc As String
    ''' <summary>
    ''' Passed to the report exactly as stored, so it must already be in the form the printed record
    ''' should show.
    ''' </summary>
    Private m_dateOfBirth As String
    ''' <summary>
    ''' This nationality pair belongs to the resident only. The father's and mother's nationality
    ''' pairs below have their own fields and are never filled from this one.
    ''' </summary>
    Private m_nationalityCode As String
    Private m_nationalityDesc As String
    ''' <summary>
    ''' Owner status keeps only a description, with no code field to go with it. The
    ''' status-of-person value just after it keeps both a code and a description.
    ''' </summary>
    Private m_ownerStatusDesc As String
    Private m_statusOfPersonCode As String
    Private m_statusOfPersonDesc As String
    ''' <summary>
    ''' printForm sends the day, month and year fields below, not this whole date. Nothing here
    ''' keeps the two forms in step, so callers must fill them consistently.
    ''' </summary>
    Private m_dateOfMoveIn As String
    ''' <summary>
    ''' Day, month and year are three separate strings with no range or calendar check. For example,
    ''' "31" with "02" is accepted and kept as given.
    ''' </summary>
    Private m_ddOfMoveIn As String
    Private m_mmOfMoveIn As String
    Private m_yyyyOfMoveIn As String
    ''' <summary>
    ''' Age is text set by the caller, not computed from dateOfBirth. Setting either value leaves
    ''' the other as it was.
    ''' </summary>
    Private m_age As String
    ''' <summary>
    ''' Follows the same rules as peopleId: 13 digits printed 1-4-5-2-1, and an all-zero value
    ''' prints the zero placeholder.
    ''' </summary>
    Private m_fatherPersonalID As String
    ''' <summary>
    ''' The father is recorded as one name string, not split into title, first and last parts like
    ''' the resident.
    ''' </summary>
    Private m_fatherName As String
    Private m_fatherNationalityCode As String
    Private m_fatherNationalityDesc As String
    ''' <summary>
    ''' Follows the same rules as peopleId: 13 digits printed 1-4-5-2-1, and an all-zero value
    ''' prints the zero placeholder.
    ''' </summary>
    Private m_motherPersonalID As String
    Private m_motherName As String
    Private m_motherNationalityCode As String
    Private m_motherNationalityDesc As String
    ''' <summary>
    ''' This is a standalone value, not assembled from the title and name properties. Editing
    ''' firstName or lastName does not update it.
    ''' </summary>
    Private m_fullnameAndRank As String
    ''' <summary>
    ''' Sent to the report as one prepared line. The separate house, road and area fields below are
    ''' not combined into it here.
    ''' </summary>
    Private m_address As String
    ''' <summary>
    ''' Expected to have at least 11 characters, printed in groups of 4-6-1. For example,
    ''' 12345678901 becomes 1234-567890-1. Unlike the personal IDs, there is no zero placeholder, so
    ''' a shorter value or Nothing makes the printForm constructor throw.
    ''' </summary>
    Private m_houseID As String
    ''' <summary>
    ''' The house number is separate from houseID and is not checked against it, so each must be set
    ''' on its own.
    ''' </summary>
    Private m_houseNo As String
    Private m_houseType As String
    Private m_houseTypeDesc As String
    ''' <summary>
    ''' The village number and the alley, road, subdistrict, district and province pairs that follow
    ''' are all independent strings. Nothing here checks that a road belongs to its subdistrict, or
    ''' a district to its province.
    ''' </summary>
    Private m_villageNo As String
    Private m_alleyWayCode As String
    Private m_alleyWayDesc As String
    Private m_alleyCode As String
    Private m_alleyDesc As String
    Private m_roadCode As String
    Private m_roadDesc As String
    Private m_subdistrictCode As String
    Private m_subdistrictDesc As String
    Private m_districtCode As String
    Private m_districtDesc As String
    Private m_provinceCode As String
    Private m_provinceDesc As String
    ''' <summary>
    ''' This pair follows the same pattern as the other code and description pairs: the two values
    ''' are stored side by side with no link enforced.
    ''' </summary>
    Private m_rcodeCode As String
    Private m_rcodeDesc As String
    ''' <summary>
    ''' printForm sends this value and getGetDate as the report's getByOfficer and getDate
    ''' parameters.
    ''' </summary>
    Private m_getByOfficer As String
    ''' <summary>
    ''' This date is kept as text with no parsing. Any date formatting must already be applied
    ''' before it is assigned.
    ''' </summary>
    Private m_getGetDate As String

    ''' <summary>
    ''' Every property is a plain get and set over its backing field, and the class has no
    ''' constructor or field initializers. Each value is therefore Nothing until a caller assigns
    ''' it, and each getter returns exactly the last value set.
    ''' </summary>
    Public Property peopleId() As String
        Get
            Return m_peopleId
        End Get
        Set(ByVal value As String)
            ' The value is stored as given, including Nothing, an empty string or a value that is
            ' not 13 digits. The format rule on m_peopleId is not checked when the value is
            ' assigned.
            m_peopleId = value
        End Set
    End Property

    Public Property titleCode() As String
        Get
            Return m_titleCode
        End Get
        Set(ByVal value As String)
            m_titleCode = value
        End Set
    End Property

    Public Property titleDesc() As String
        Get
            Return m_titleDesc
        End Get
        Set(ByVal value As String)
            m_titleDesc = value
        End Set
    End Property

    Public Property titleName() As String
        Get
            Return m_titleName
        End Get
        Set(ByVal value As String)
            ' The value is stored unchanged, with no space added or trimmed. A caller must include
            ' any separator the title needs before assigning it.
            m_titleName = value
        End Set
    End Property

    Public Property titleSex() As String
        Get
            Return m_titleSex
        End Get
        Set(ByVal value As String)
            m_titleSex = value
        End Set
    End Property

    Public Property firstName() As String
        Get
            Return m_firstName
        End Get
        Set(ByVal value As String)
            m_firstName = value
        End Set
    End Property

    Public Property middleName() As String
        Get
            Return m_middleName
        End Get
        Set(ByVal value As String)
            m_middleName = value
        End Set
    End Property

    Public Property lastName() As String
        Get
            Return m_lastName
        End Get
        Set(ByVal value As String)
            m_lastName = value
        End Set
    End Property

    Public Property genderCode() As String
        Get
            Return m_genderCode
        End Get
        Set(ByVal value As String)
            m_genderCode = value
        End Set
    End Property

    Public Property genderDesc() As String
        Get
            Return m_genderDesc
        End Get
        Set(ByVal value As String)
            m_genderDesc = value
        End Set
    End Property

    Public Property dateOfBirth() As String
        Get
            Return m_dateOfBirth
        End Get
        Set(ByVal value As String)
            ' The date is kept as the caller supplies it; no parsing or reformatting happens on
            ' set.
            m_dateOfBirth = value
        End Set
    End Property

    Public Property nationalityCode() As String
        Get
            Return m_nationalityCode
        End Get
        Set(ByVal value As String)
            m_nationalityCode = value
        End Set
    End Property

    Public Property nationalityDesc() As String
        Get
            Return m_nationalityDesc
        End Get
        Set(ByVal value As String)
            m_nationalityDesc = value
        End Set
    End Property

    Public Property ownerStatusDesc() As String
        Get
            Return m_ownerStatusDesc
        End Get
        Set(ByVal value As String)
            m_ownerStatusDesc = value
        End Set
    End Property

    Public Property statusOfPersonCode() As String
        Get
            Return m_statusOfPersonCode
        End Get
        Set(ByVal value As String)
            m_statusOfPersonCode = value
        End Set
    End Property

    Public Property statusOfPersonDesc() As String
        Get
            Return m_statusOfPersonDesc
        End Get
        Set(ByVal value As String)
            m_statusOfPersonDesc = value
        End Set
    End Property

    Public Property dateOfMoveIn() As String
        Get
            Return m_dateOfMoveIn
        End Get
        Set(ByVal value As String)
            ' Assigning the whole move-in date does not split it into ddOfMoveIn, mmOfMoveIn and
            ' yyyyOfMoveIn. Those three must be set separately to match.
            m_dateOfMoveIn = value
        End Set
    End Property

    Public Property ddOfMoveIn() As String
        Get
            Return m_ddOfMoveIn
        End Get
        Set(ByVal value As String)
            ' Setting the day alone does not update dateOfMoveIn, so the whole date and its parts
            ' can drift apart if only one side is changed.
            m_ddOfMoveIn = value
        End Set
    End Property

    Public Property mmOfMoveIn() As String
        Get
            Return m_mmOfMoveIn
        End Get
        Set(ByVal value As String)
            m_mmOfMoveIn = value
        End Set
    End Property

    Public Property yyyyOfMoveIn() As String
        Get
            Return m_yyyyOfMoveIn
        End Get
        Set(ByVal value As String)
            ' The year is kept as whatever text is given. There is no four-digit check, despite
            ' the property name.
            m_yyyyOfMoveIn = value
        End Set
    End Property

    Public Property age() As String
        Get
            Return m_age
        End Get
        Set(ByVal value As String)
            ' The age is stored as text, so a non-numeric value is accepted here.
            m_age = value
        End Set
    End Property

    Public Property fatherPersonalID() As String
        Get
            Return m_fatherPersonalID
        End Get
        Set(ByVal value As String)
            ' Like peopleId, the setter accepts any string. The 13-digit expectation on
            ' m_fatherPersonalID is not enforced at assignment.
            m_fatherPersonalID = value
        End Set
    End Property

    Public Property fatherName() As String
        Get
            Return m_fatherName
        End Get
        Set(ByVal value As String)
            m_fatherName = value
        End Set
    End Property

    Public Property fatherNationalityCode() As String
        Get
            Return m_fatherNationalityCode
        End Get
        Set(ByVal value As String)
            m_fatherNationalityCode = value
        End Set
    End Property

    Public Property fatherNationalityDesc() As String
        Get
            Return m_fatherNationalityDesc
        End Get
        Set(ByVal value As String)
            m_fatherNationalityDesc = value
        End Set
    End Property

    Public Property motherPersonalID() As String
        Get
            Return m_motherPersonalID
        End Get
        Set(ByVal value As String)
            ' Like peopleId, the setter accepts any string. The 13-digit expectation on
            ' m_motherPersonalID is not enforced at assignment.
            m_motherPersonalID = value
        End Set
    End Property

    Public Property motherName() As String
        Get
            Return m_motherName
        End Get
        Set(ByVal value As String)
            m_motherName = value
        End Set
    End Property

    Public Property motherNationalityCode() As String
        Get
            Return m_motherNationalityCode
        End Get
        Set(ByVal value As String)
            m_motherNationalityCode = value
        End Set
    End Property

    Public Property motherNationalityDesc() As String
        Get
            Return m_motherNationalityDesc
        End Get
        Set(ByVal value As String)
            m_motherNationalityDesc = value
        End Set
    End Property

    Public Property fullnameAndRank() As String
        Get
            Return m_fullnameAndRank
        End Get
        Set(ByVal value As String)
            m_fullnameAndRank = value
        End Set
    End Property

    Public Property address() As String
        Get
            Return m_address
        End Get
        Set(ByVal value As String)
            ' The address line is stored as given. Later changes to houseNo, roadDesc or the other
            ' address parts do not rebuild it.
            m_address = value
        End Set
    End Property

    Public Property houseID() As String
        Get
            Return m_houseID
        End Get
        Set(ByVal value As String)
            ' The setter accepts values shorter than 11 characters, and Nothing. A bad houseID is
            ' therefore not rejected here but only later, where the value is used.
            m_houseID = value
        End Set
    End Property

    Public Property houseNo() As String
        Get
            Return m_houseNo
        End Get
        Set(ByVal value As String)
            m_houseNo = value
        End Set
    End Property

    Public Property houseType() As String
        Get
            Return m_houseType
        End Get
        Set(ByVal value As String)
            m_houseType = value
        End Set
    End Property

    Public Property houseTypeDesc() As String
        Get
            Return m_houseTypeDesc
        End Get
        Set(ByVal value As String)
            m_houseTypeDesc = value
        End Set
    End Property

    Public Property villageNo() As String
        Get
            Return m_villageNo
        End Get
        Set(ByVal value As String)
            m_villageNo = value
        End Set
    End Property

    Public Property alleyWayCode() As String
        Get
            Return m_alleyWayCode
        End Get
        Set(ByVal value As String)
            m_alleyWayCode = value
        End Set
    End Property

    Public Property alleyWayDesc() As String
        Get
            Return m_alleyWayDesc
        End Get
        Set(ByVal value As String)
            m_alleyWayDesc = value
        End Set
    End Property

    Public Property alleyCode() As String
        Get
            Return m_alleyCode
        End Get
        Set(ByVal value As String)
            m_alleyCode = value
        End Set
    End Property

    Public Property alleyDesc() As String
        Get
            Return m_alleyDesc
        End Get
        Set(ByVal value As String)
            m_alleyDesc = value
        End Set
    End Property

    Public Property roadCode() As String
        Get
            Return m_roadCode
        End Get
        Set(ByVal value As String)
            m_roadCode = value
        End Set
    End Property

    Public Property roadDesc() As String
        Get
            Return m_roadDesc
        End Get
        Set(ByVal value As String)
            m_roadDesc = value
        End Set
    End Property

    Public Property subdistrictCode() As String
        Get
            Return m_subdistrictCode
        End Get
        Set(ByVal value As String)
            m_subdistrictCode = value
        End Set
    End Property

    Public Property subdistrictDesc() As String
        Get
            Return m_subdistrictDesc
        End Get
        Set(ByVal value As String)
            m_subdistrictDesc = value
        End Set
    End Property

    Public Property districtCode() As String
        Get
            Return m_districtCode
        End Get
        Set(ByVal value As String)
            m_districtCode = value
        End Set
    End Property

    Public Property districtDesc() As String
        Get
            Return m_districtDesc
        End Get
        Set(ByVal value As String)
            m_districtDesc = value
        End Set
    End Property

    Public Property provinceCode() As String
        Get
            Return m_provinceCode
        End Get
        Set(ByVal value As String)
            m_provinceCode = value
        End Set
    End Property

    Public Property provinceDesc() As String
        Get
            Return m_provinceDesc
        End Get
        Set(ByVal value As String)
            m_provinceDesc = value
        End Set
    End Property

    Public Property rcodeCode() As String
        Get
            Return m_rcodeCode
        End Get
        Set(ByVal value As String)
            ' The region code is stored without checking that it matches rcodeDesc.
            m_rcodeCode = value
        End Set
    End Property

    Public Property rcodeDesc() As String
        Get
            Return m_rcodeDesc
        End Get
        Set(ByVal value As String)
            m_rcodeDesc = value
        End Set
    End Property

    Public Property getByOfficer() As String
        Get
            Return m_getByOfficer
        End Get
        Set(ByVal value As String)
            ' The officer value is stored as given, with no check that it is non-empty.
            m_getByOfficer = value
        End Set
    End Property

    Public Property getGetDate() As String
        Get
            Return m_getGetDate
        End Get
        Set(ByVal value As String)
            ' The date text is stored unchanged. The getter above returns Nothing if this setter
            ' was never called.
            m_getGetDate = value
        End Set
    End Property

End Class
