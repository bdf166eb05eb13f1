Module MOD_3D_Project
    ''' <summary>
    ''' Single project instance shared by the whole program: the one CountryLookup.Project3D holds,
    ''' under this module's name; the module functions below read it at call time, so they follow it
    ''' if it is replaced.
    ''' </summary>
    Public Property Project3D As CountryLookup.ProjectModel
        Get
            Return CountryLookup.Project3D
        End Get
        Set(value As CountryLookup.ProjectModel)
            CountryLookup.Project3D = value
        End Set
    End Property
    Public HoloTempDirectory As String

    ''' <summary>
    ''' Starts at -1 before any stage is picked, so code that reads it must handle a negative value.
    ''' </summary>
    Public Project3D_StageNumber As Integer = -1

    ''' <summary>
    ''' Forwards to the current Project3D, so after a new project is assigned this returns that
    ''' project's info and not the old one.
    ''' </summary>
    Function GeneralInfo() As ProjectInfoHelper.ProjectInfo2


        Return Project3D.GeneralInfo

    End Function

    ''' <summary>
    ''' i is passed ByRef but never changed here. An index outside the array throws
    ''' IndexOutOfRangeException, and a DesignSections array that is Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Function DesignSections(ByRef i As Integer) As SummaryTableBuilder.DesignSection


        Return Project3D.DesignSections(i)

    End Function

    ''' <summary>
    ''' Returns the project's own array reference rather than a copy, so element changes made by the
    ''' caller go straight into the project.
    ''' </summary>
    Function DesignSections() As SummaryTableBuilder.DesignSection()

        Return Project3D.DesignSections

    End Function

    Public Show_3D_StructuralSections As Boolean = True



    ''' <summary>
    ''' The project unit systems (GeneralInfo.UnitSystem) whose stresses and moduli scale by
    ''' 1/ConvDX² rather than by ConvE: 1, 5 and 3, as MOD_PyPile's section routines test them. The
    ''' pile calculator names them in two ways; each name takes the code at its place in that test.
    ''' </summary>
    Public Enum Units As Integer
        English_inkips = 1
        English_inlbs = 5
        English_ftkips = 3
        SI = 1
        SItm = 5
        SIcm = 3
    End Enum
End Module
