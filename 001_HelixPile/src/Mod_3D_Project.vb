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



End Module
