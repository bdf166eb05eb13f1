''' <summary>
''' A Windows Forms dialog that connects to a project database through
''' SectionPropertyQueries.ProjectRepository, lists its projects with pile and load-test statistics,
''' and lets the user filter the list and pick one project. Connecting builds the repository from
''' the connection text, then LoadProjects turns each ProjectInfo2 into a ProjectSummary, querying
''' statistics and CPT/SPT checks per project, and stores the results in projectList.
''' PopulateFilterDropdowns derives the state and pile-type choices from that list, and ApplyFilters
''' copies the matching subset into filteredProjects, which the grid binds to and which also
''' supplies the row-header keys by index. Grid selection sets selectedProject, and confirming an
''' import closes the form with DialogResult OK, after which the caller reads SelectedProjectKey,
''' SelectedProjectInfo and ConnectionString.
''' </summary>
Public Class FRM_FHWAProjectBrowser

    ' Data properties
    Private projectList As List(Of ProjectSummary)
    ''' <summary>
    ''' Holds the subset of projectList that passed the current filters; it is the grid's
    ''' DataSource, so row i of the grid is expected to be item i of this list.
    ''' </summary>
    Private filteredProjects As List(Of ProjectSummary)
    ''' <summary>
    ''' Stays Nothing until btnConnect_Click creates it; LoadProjects exits at once while it is
    ''' Nothing.
    ''' </summary>
    Private repository As SectionPropertyQueries.ProjectRepository
    ''' <summary>
    ''' Tracks the grid's current row through dgvProjects_SelectionChanged and is what the public
    ''' Selected* properties report after the dialog closes.
    ''' </summary>
    Private selectedProject As ProjectSummary

    ''' <summary>
    ''' Summary class to hold project data for display
    ''' </summary>
    Public Class ProjectSummary
        ''' <summary>
        ''' Filled from ProjectInfo2.ProjectNumber; it is also written into each grid row header and
        ''' returned by SelectedProjectKey.
        ''' </summary>
        Public Property ProjectKey As Integer
        ''' <summary>
        ''' Filled from ProjectInfo2.Client, and shown under the "Name" column.
        ''' </summary>
        Public Property ProjectName As String
        Public Property Description As String
        Public Property Location As String
        Public Property Engineer As String
        ''' <summary>
        ''' Derived from Location by ExtractStateFromLocation, never read from the database
        ''' directly; the state dropdown lists these values.
        ''' </summary>
        Public Property State As String
        Public Property LoadTestCount As Integer
        ''' <summary>
        ''' Sum of every count in the PileTypeCounts statistic, including zero entries; stays 0 when
        ''' the statistic is absent or the lookup fails.
        ''' </summary>
        Public Property PileCount As Integer
        ''' <summary>
        ''' Text of the form "EP: 3, PCP: 2" built in LoadProjects, or "Unknown" when statistics
        ''' fail; ParsePileTypes reads it back for the pile-type filter.
        ''' </summary>
        Public Property PileTypes As String
        Public Property DateCreated As DateTime?
        Public Property HasCPTData As Boolean
        Public Property HasSPTData As Boolean
    End Class

    ''' <summary>
    ''' Constructor with optional preset connection string
    ''' </summary>
    Public Sub New(presetConnectionString As String)

        ' Initialize form properties
        InitializeProject()
        ' Must run after InitializeProject, because it adds items to cmbStateFilter and
        ' cmbPileTypeFilter, which only exist once InitializeProject has created them.
        InitializeData()


        ' Hide window icon
        Me.ShowIcon = False

        ' Hide from taskbar too
        Me.ShowInTaskbar = False

        Me.BackColor = Color.FromArgb(245, 245, 245)  ' Light gray background
        ' Handle preset connection string
        If Not String.IsNullOrEmpty(presetConnectionString) Then
            ' A preset string is locked read-only so the user cannot change it, and
            ' ConnectionString hands the same text back to the caller.
            txtConnection.Text = presetConnectionString
            ' Lock the connection string field since it's pre-configured
            txtConnection.ReadOnly = True
            ' Auto-connect on form load
            Try
                SetStatus("Connecting with preset configuration...")
                ' btnConnect_Click catches and reports its own errors, so this Catch only sees
                ' exceptions raised outside that handler.
                btnConnect.PerformClick()
            Catch ex As Exception
                MessageBox.Show($"Failed to connect with preset configuration: {ex.Message}",
                               "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Set up the form properties and layout
    ''' </summary>
    Private Sub InitializeProject()
        ' Form properties
        Me.Text = "Cloud FHWA Projects"
        Me.Size = New Size(4958, 316)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MinimumSize = New Size(1931, 861)

        ' Main layout
        Dim mainLayout As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 1,
            .RowCount = 5
        }
        ' Five rows, all fixed height except the grid row, which is the only percentage row and so
        ' takes whatever height is left; the row indices here must match the Controls.Add calls at
        ' the end of this method.
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 77))    ' Connection panel
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 77))    ' Filter panel
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 81))   ' Data grid (most space)
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 63))   ' Buttons
        mainLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 19))  ' Status bar

        ' Connection panel
        Dim connectionPanel As New GroupBox With {
            .Text = "Connection",
            .Dock = DockStyle.Fill,
            .Padding = New Padding(10, 42, 10, 10)
        }

        Dim connectionLayout As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 3
        }
        ' The text box column is the only percentage column, so it absorbs all spare width while
        ' the two buttons keep a fixed width.
        connectionLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 38))
        connectionLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 77))
        connectionLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 77))

        txtConnection = New TextBox With {
            .Dock = DockStyle.Fill,
            .Text = "",
            .Anchor = AnchorStyles.Left Or AnchorStyles.Right
        }

        btnConnect = New Button With {
            .Text = "Connect",
            .Dock = DockStyle.Fill
        }

        ' Starts disabled and is enabled only after a successful connect, since LoadProjects does
        ' nothing without a repository.
        btnRefresh = New Button With {
            .Text = "Refresh",
            .Dock = DockStyle.Fill,
            .Enabled = False
        }

        connectionLayout.Controls.Add(txtConnection, 0, 0)
        connectionLayout.Controls.Add(btnConnect, 1, 0)
        connectionLayout.Controls.Add(btnRefresh, 2, 0)

        connectionPanel.Controls.Add(connectionLayout)

        ' Filter panel
        Dim filterPanel As New GroupBox With {
            .Text = "Project Filters",
            .Dock = DockStyle.Fill,
            .Padding = New Padding(10, 42, 10, 10)
        }

        Dim filterLayout As New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .ColumnCount = 6
        }
        filterLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 63)) ' Search label
        filterLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 16)) ' Search box
        filterLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 15)) ' State label
        filterLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 19)) ' State filter
        filterLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 38)) ' Pile type label
        filterLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 19)) ' Pile type filter

        Dim searchLabel As New Label With {
            .Text = "Search:",
            .TextAlign = ContentAlignment.MiddleLeft,
            .Dock = DockStyle.Fill
        }

        ' This placeholder text is compared literally in ApplyFilters and skipped as a search
        ' term; changing it here requires changing it there too.
        txtSearch = New TextBox With {
            .Dock = DockStyle.Fill,
            .Text = "Search projects...",
            .ForeColor = Color.Gray
        }

        Dim stateLabel As New Label With {
            .Text = "State:",
            .TextAlign = ContentAlignment.MiddleLeft,
            .Dock = DockStyle.Fill
        }

        ' DropDownList limits the choice to listed items; index 0 is always the "All" entry, and
        ' ApplyFilters treats only an index above 0 as an active filter.
        cmbStateFilter = New ComboBox With {
            .Dock = DockStyle.Fill,
            .DropDownStyle = ComboBoxStyle.DropDownList
        }

        Dim pileTypeLabel As New Label With {
            .Text = "Pile Type:",
            .TextAlign = ContentAlignment.MiddleLeft,
            .Dock = DockStyle.Fill
        }

        cmbPileTypeFilter = New ComboBox With {
            .Dock = DockStyle.Fill,
            .DropDownStyle = ComboBoxStyle.DropDownList
        }

        filterLayout.Controls.Add(searchLabel, 0, 0)
        filterLayout.Controls.Add(txtSearch, 1, 0)
        filterLayout.Controls.Add(stateLabel, 2, 0)
        filterLayout.Controls.Add(cmbStateFilter, 3, 0)
        filterLayout.Controls.Add(pileTypeLabel, 4, 0)
        filterLayout.Controls.Add(cmbPileTypeFilter, 5, 0)

        filterPanel.Controls.Add(filterLayout)

        ' Data grid
        dgvProjects = New DataGridView With {
            .Dock = DockStyle.Fill,
            .AutoGenerateColumns = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False,
            .ReadOnly = True,
            .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        }

        ' Columns are defined by hand because AutoGenerateColumns is False, so Engineer,
        ' DateCreated and ProjectKey get no column; the key appears only in the row header.
        SetupDataGridColumns()

        ' Action buttons
        Dim buttonPanel = New Panel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(10, 10, 10, 5)
        }
        ' RightToLeft flow places the first added control at the right edge, so Close ends up
        ' rightmost and btnImportSelected sits to its left.
        Dim buttonLayout As New FlowLayoutPanel With {
            .Dock = DockStyle.Fill,
            .FlowDirection = FlowDirection.RightToLeft,
            .WrapContents = False,
            .AutoSize = False
        }

        ' Its DialogResult of Cancel matches what btnClose_Click sets, so the caller sees Cancel
        ' whichever way this button closes the form.
        btnClose = New Button With {
            .Text = "Close",
            .Size = New Size(364, 80),
            .DialogResult = DialogResult.Cancel,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        }

        ' Stays disabled until dgvProjects_SelectionChanged finds a selected row.
        btnImportSelected = New Button With {
            .Text = "Continue Browsing",
            .Size = New Size(38, 80),
            .Enabled = False,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        }


        buttonLayout.Controls.Add(btnClose)
        buttonLayout.Controls.Add(btnImportSelected)

        buttonPanel.Controls.Add(buttonLayout)

        ' Status bar
        Dim statusPanel = New Panel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(0),
            .BackColor = SystemColors.Control  ' This gives it a subtle different background
        }

        lblStatus = New Label With {
            .Text = "Ready to connect...",
            .Dock = DockStyle.Fill,
            .TextAlign = ContentAlignment.MiddleLeft,
            .Padding = New Padding(5, 5, 0, 5),  ' Add padding
            .BackColor = SystemColors.Control
        }

        ' Hidden at start; ShowProgress toggles its visibility around each database operation.
        progressBar = New ProgressBar With {
            .Width = 41,
            .Height = 42,
            .Dock = DockStyle.Right,
            .Visible = False,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right,  ' Anchored to the right edge
            .Margin = New Padding(0, 5, 5, 5)
        }

        statusPanel.Controls.Add(lblStatus)
        statusPanel.Controls.Add(progressBar)

        ' Add controls to main layout
        mainLayout.Controls.Add(connectionPanel, 0, 0)
        mainLayout.Controls.Add(filterPanel, 0, 1)
        mainLayout.Controls.Add(dgvProjects, 0, 2)
        mainLayout.Controls.Add(buttonPanel, 0, 3)
        mainLayout.Controls.Add(statusPanel, 0, 4)

        ' Add main layout to form
        Me.Controls.Add(mainLayout)
    End Sub

    ''' <summary>
    ''' Set up the data grid columns
    ''' </summary>
    Private Sub SetupDataGridColumns()
        dgvProjects.Columns.Clear()
        dgvProjects.Columns.Clear()

        ' Add row numbers option
        dgvProjects.RowHeadersVisible = True
        ' Row headers are made visible because dgvProjects_DataBindingComplete writes each
        ' project's key into them.
        dgvProjects.RowHeadersWidth = 290

        AddHandler dgvProjects.DataBindingComplete, AddressOf dgvProjects_DataBindingComplete
        ' Project Name
        Dim nameColumn = New DataGridViewTextBoxColumn With {
            .HeaderText = "Name",
            .DataPropertyName = "ProjectName",
            .FillWeight = 82,
            .SortMode = DataGridViewColumnSortMode.Automatic
        }
        ' In Fill mode each column's width share is its FillWeight over the total of all weights;
        ' the nine weights add up to 229, so Name gets 82/229, about 36% of the width, and State
        ' gets 5/229, about 2%.
        dgvProjects.Columns.Add(nameColumn)

        ' Location
        Dim locationColumn = New DataGridViewTextBoxColumn With {
            .HeaderText = "Location",
            .DataPropertyName = "Location",
            .FillWeight = 17,
            .SortMode = DataGridViewColumnSortMode.Automatic
        }
        dgvProjects.Columns.Add(locationColumn)

        ' State
        Dim stateColumn = New DataGridViewTextBoxColumn With {
            .HeaderText = "State",
            .DataPropertyName = "State",
            .FillWeight = 5,
            .SortMode = DataGridViewColumnSortMode.Automatic
        }
        dgvProjects.Columns.Add(stateColumn)

        ' Description
        Dim descColumn = New DataGridViewTextBoxColumn With {
            .HeaderText = "Description",
            .DataPropertyName = "Description",
            .FillWeight = 33,
            .SortMode = DataGridViewColumnSortMode.Automatic
        }
        dgvProjects.Columns.Add(descColumn)

        ' Pile Count column right after description
        Dim pileCountColumn = New DataGridViewTextBoxColumn With {
            .HeaderText = "Piles",
            .DataPropertyName = "PileCount",
            .FillWeight = 5,  ' Compact width
            .DefaultCellStyle = New DataGridViewCellStyle With {
                .Alignment = DataGridViewContentAlignment.MiddleCenter
            },
            .SortMode = DataGridViewColumnSortMode.Automatic
        }
        dgvProjects.Columns.Add(pileCountColumn)

        ' Test count
        Dim countColumn = New DataGridViewTextBoxColumn With {
                .HeaderText = "Tests",
                .DataPropertyName = "LoadTestCount",
                .FillWeight = 5,
                .DefaultCellStyle = New DataGridViewCellStyle With {
                    .Alignment = DataGridViewContentAlignment.MiddleCenter
                },
                .SortMode = DataGridViewColumnSortMode.Automatic
            }
        dgvProjects.Columns.Add(countColumn)

        ' Pile Types
        Dim pileColumn = New DataGridViewTextBoxColumn With {
                .HeaderText = "Pile Types",
                .DataPropertyName = "PileTypes",
                .FillWeight = 74,
                .SortMode = DataGridViewColumnSortMode.Automatic
            }
        dgvProjects.Columns.Add(pileColumn)

        ' CPT Data indicator
        Dim hasCPTColumn = New DataGridViewCheckBoxColumn With {
                .HeaderText = "CPT",
                .DataPropertyName = "HasCPTData",
                .FillWeight = 4,
                .SortMode = DataGridViewColumnSortMode.Automatic
            }
        dgvProjects.Columns.Add(hasCPTColumn)

        ' SPT Data indicator
        Dim hasSPTColumn = New DataGridViewCheckBoxColumn With {
                .HeaderText = "SPT",
                .DataPropertyName = "HasSPTData",
                .FillWeight = 4,
                .SortMode = DataGridViewColumnSortMode.Automatic
            }
        dgvProjects.Columns.Add(hasSPTColumn)

    End Sub

    ''' <summary>
    ''' Runs after each rebind and labels row i with the key of filteredProjects(i); this relies on
    ''' the grid rows being in the same order as that list, and the bound check stops an index past
    ''' its end.
    ''' </summary>
    Private Sub dgvProjects_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles dgvProjects.DataBindingComplete
        For i As Integer = 0 To dgvProjects.Rows.Count - 1
            If i < filteredProjects.Count Then
                dgvProjects.Rows(i).HeaderCell.Value = filteredProjects(i).ProjectKey.ToString()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Initialize data collections
    ''' </summary>
    Private Sub InitializeData()
        ' Initialize collections
        projectList = New List(Of ProjectSummary)
        ' Both lists start empty rather than Nothing, so the filter handlers' Count check and
        ' ApplyFilters can run before any data is loaded.
        filteredProjects = New List(Of ProjectSummary)

        ' Initialize filter controls
        cmbStateFilter.Items.Add("All States")
        ' Setting SelectedIndex raises SelectedIndexChanged, but the handler does nothing here
        ' because projectList is still empty.
        cmbStateFilter.SelectedIndex = 0

        cmbPileTypeFilter.Items.Add("All Types")
        cmbPileTypeFilter.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Connect to the database and load projects
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConnect.Click
        ' GetAvailableProjects is called here only to prove the connection works and to report the
        ' count; LoadProjects then queries the project list a second time to build the summaries.
        Try
            SetStatus("Connecting to database...")
            ShowProgress(True)

            ' Create repository with provided connection string
            repository = New SectionPropertyQueries.ProjectRepository(txtConnection.Text)

            ' Test the connection and load projects
            Dim projects As List(Of SectionPropertyQueries.ProjectInfo2) = repository.GetAvailableProjects()

            ' After success Connect is disabled and the connection text is locked, so the
            ' repository is created once and later reloads go through Refresh.
            btnRefresh.Enabled = True
            btnConnect.Enabled = False
            txtConnection.ReadOnly = True

            ' Update status and load project data
            SetStatus($"Connected successfully. Found {projects.Count} projects.")
            LoadProjects()

        Catch ex As Exception
            MessageBox.Show($"Error connecting to database: {ex.Message}",
                          "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            SetStatus("Connection failed.")
        Finally
            ' Runs on success and on failure; LoadProjects also hides the bar in its own Finally,
            ' so the bar is hidden twice after a successful connect.
            ShowProgress(False)
        End Try
    End Sub

    ''' <summary>
    ''' Handle refresh button click
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        LoadProjects()
    End Sub

    ''' <summary>
    ''' Load projects from the database
    ''' </summary>
    Private Sub LoadProjects()
        ' Refresh is the only other caller, and it is enabled only after a connect succeeds, so
        ' this guard matters mainly if the call order changes.
        If repository Is Nothing Then Exit Sub

        Try
            SetStatus("Loading projects...")
            ShowProgress(True)

            ' Get basic project info
            Dim projects As List(Of SectionPropertyQueries.ProjectInfo2) = repository.GetAvailableProjects()

            ' Clear existing data
            projectList.Clear()

            ' For each project, get additional summary data
            For i As Integer = 0 To projects.Count - 1
                ' Each project gets its own inner Try, so a statistics failure for one project
                ' keeps its defaults while the loop goes on with the next; only a failure of the
                ' list query itself reaches the outer Catch.
                Dim project = projects(i)
                Dim summary As New ProjectSummary() With {
                    .ProjectKey = project.ProjectNumber,
                    .ProjectName = project.Client,
                    .Description = project.Description,
                    .Location = project.Location,
                    .Engineer = project.Engineer,
                    .DateCreated = project.ReportDate
                }

                ' Extract state from location
                summary.State = ExtractStateFromLocation(project.Location)

                ' Get additional stats for this project
                Try
                    ' Get project statistics
                    Dim stats As Dictionary(Of String, Object) = repository.GetFHWAProjectStatistics(project.ProjectNumber)

                    ' When the key is missing, LoadTestCount keeps its Integer default of 0; CInt
                    ' throws if the stored value cannot be converted, which the inner Catch turns
                    ' into the defaults below.
                    If stats.ContainsKey("LoadTestCount") Then
                        summary.LoadTestCount = CInt(stats("LoadTestCount"))
                    End If

                    If stats.ContainsKey("PileTypeCounts") Then
                        ' CType throws an InvalidCastException if the stored value is not a
                        ' Dictionary(Of String, Integer), which sends this project to the inner
                        ' Catch.
                        Dim pileTypeCounts As Dictionary(Of String, Integer) =
                            CType(stats("PileTypeCounts"), Dictionary(Of String, Integer))

                        ' Calculate total pile count
                        summary.PileCount = pileTypeCounts.Values.Sum()

                        ' Create a string of pile types and counts
                        summary.PileTypes = String.Join(", ",
                                                      pileTypeCounts.Where(Function(kvp) kvp.Value > 0) _
                                                                   .Select(Function(kvp) $"{kvp.Key}: {kvp.Value}"))
                    End If

                    ' Check for CPT and SPT data
                    summary.HasCPTData = CheckForCPTData(project.ProjectNumber)
                    ' Both checks swallow their own exceptions and return False, so a failed check
                    ' looks the same as a project without that data.
                    summary.HasSPTData = CheckForSPTData(project.ProjectNumber)

                Catch ex As Exception
                    ' Continue with basic info if it fails
                    summary.LoadTestCount = 0
                    ' Overwrites any values set before the failure; for example a failure after
                    ' LoadTestCount was read still resets it to 0, and "Unknown" later parses as
                    ' its own pile type in the filter.
                    summary.PileCount = 0  ' Default pile count
                    summary.PileTypes = "Unknown"
                End Try

                ' Projects are added whether or not their statistics loaded, so projectList.Count
                ' always equals the number of projects returned by the repository.
                projectList.Add(summary)

                ' Update progress
                SetStatus($"Processing projects... ({i + 1}/{projects.Count})")
            Next


            ' The dropdowns are rebuilt from the new data before filtering; resetting their
            ' selection to "All" raises SelectedIndexChanged, which already calls ApplyFilters, so
            ' any earlier state or pile-type choice is dropped on every reload.
            PopulateFilterDropdowns()


            ' Apply filters and update grid
            ApplyFilters()

            ' Update status
            SetStatus($"Loaded {projectList.Count} projects.")

        Catch ex As Exception
            MessageBox.Show($"Error loading projects: {ex.Message}",
                          "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            SetStatus("Error loading projects.")
        Finally
            ShowProgress(False)
        End Try
    End Sub

    ''' <summary>
    ''' Extract state from location string
    ''' </summary>
    Private Function ExtractStateFromLocation(ByVal location As String) As String
        ' Empty or missing locations map to "Unknown", which then appears as an ordinary choice in
        ' the state dropdown.
        If String.IsNullOrEmpty(location) Then Return "Unknown"

        ' Try to find state abbreviation at the end of location string
        ' Common patterns: "City, ST" or just "ST"
        Dim parts = location.Split(","c)
        ' The last comma-separated part wins: "Austin, TX" gives "TX" and "Portland, Oregon, USA"
        ' gives "USA"; this part is trimmed but not upper-cased, so "Austin, tx" yields "tx" as a
        ' separate filter value, and "Austin," yields an empty string.
        If parts.Length >= 2 Then
            Return parts.Last().Trim()
        ElseIf location.Trim().Length = 2 Then
            ' A bare two-letter location such as "ny" becomes "NY"; anything else without a comma,
            ' such as "Texas", is returned trimmed as it is.
            Return location.Trim().ToUpper()
        Else
            Return location.Trim()
        End If
    End Function

    ''' <summary>
    ''' Check if project has CPT data
    ''' </summary>
    Private Function CheckForCPTData(ByVal projectKey As Integer) As Boolean
        ' Any exception from the repository, including one caused by a broken connection, is
        ' reported as False.
        Try
            ' Use repository's quick check
            Return repository.QuickCheckForCPTData(projectKey)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Check if project has SPT data
    ''' </summary>
    Private Function CheckForSPTData(ByVal projectKey As Integer) As Boolean
        Try
            ' Use repository's quick check
            Return repository.QuickCheckForSPTData(projectKey)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Populate filter dropdowns based on loaded data
    ''' </summary>
    Private Sub PopulateFilterDropdowns()
        ' Populate state filter
        cmbStateFilter.Items.Clear()
        ' Re-adding "All States" first keeps index 0 as the no-filter entry that ApplyFilters
        ' depends on.
        cmbStateFilter.Items.Add("All States")

        ' Empty states are excluded from the list, so a project whose State is empty can only be
        ' seen with "All States" selected.
        Dim states = projectList.Select(Function(p) p.State).Distinct() _
                              .Where(Function(s) Not String.IsNullOrEmpty(s)) _
                              .OrderBy(Function(s) s)

        For Each state As String In states
            cmbStateFilter.Items.Add(state)
        Next

        cmbStateFilter.SelectedIndex = 0

        ' Populate pile type filter
        cmbPileTypeFilter.Items.Clear()
        cmbPileTypeFilter.Items.Add("All Types")

        ' The HashSet removes duplicates case-sensitively, so "EP" and "ep" would both be listed.
        Dim allPileTypes As New HashSet(Of String)
        For Each project In projectList
            If Not String.IsNullOrEmpty(project.PileTypes) Then
                ' Split the pile types string and add individual types
                Dim types = ParsePileTypes(project.PileTypes)
                For Each pileType As String In types
                    If Not String.IsNullOrEmpty(pileType) Then
                        allPileTypes.Add(pileType)
                    End If
                Next
            End If
        Next

        For Each pileType As String In allPileTypes.OrderBy(Function(t) t)
            cmbPileTypeFilter.Items.Add(pileType)
        Next

        cmbPileTypeFilter.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Parse pile types from formatted string like "EP: 3, SHP: 5"
    ''' </summary>
    Private Function ParsePileTypes(ByVal pileTypesString As String) As List(Of String)
        ' Returns the type codes from a PileTypes string; for example "EP: 3, SHP: 5" splits into
        ' "EP: 3" and "SHP: 5", each starts with a known prefix, and the text before each colon
        ' gives the result {"EP", "SHP"}.
        Dim result As New List(Of String)

        ' Known pile type prefixes to look for
        Dim pileTypePrefixes() As String = {
        "EP", "SHP", "PCP", "CFA", "HBP", "WTP", "STP", "NSP", "FRP", "CIPC",
        "SSP", "PCYL", "AUG", "DRP", "DPD", "GIP"
    }

        ' Split by commas
        Dim tokens = pileTypesString.Split(","c)

        ' Holds the token text collected for the type being built; it is emitted only when the
        ' next known-prefix token arrives or when the loop ends.
        Dim currentType As String = ""

        For Each token In tokens
            Dim cleanToken As String = token.Trim()

            ' Check if token starts with any known pile type prefix
            If pileTypePrefixes.Any(Function(prefix) cleanToken.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)) Then
                ' If we were accumulating a previous type, save it
                If Not String.IsNullOrEmpty(currentType) Then
                    ' Extract just the prefix part (before any colon)
                    Dim prefixPart = currentType.Split(":"c)(0).Trim()
                    result.Add(prefixPart)
                End If
                ' Start a new type
                currentType = cleanToken
            Else
                ' Continue building current type (this handles numbers, colons, etc.)
                If Not String.IsNullOrEmpty(currentType) Then
                    currentType &= " " & cleanToken
                Else
                    ' A first token without a known prefix, such as "Unknown", starts the current
                    ' type anyway, so "Unknown" is returned as a type of its own.
                    currentType = cleanToken
                End If
            End If
        Next

        ' Don't forget the last type
        If Not String.IsNullOrEmpty(currentType) Then
            ' Only the text before the first colon is kept, trimmed, so the counts never reach the
            ' filter dropdown.
            Dim prefixPart = currentType.Split(":"c)(0).Trim()
            result.Add(prefixPart)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Apply filters to the project list
    ''' </summary>
    Private Sub ApplyFilters()
        ' Start with all projects
        filteredProjects = projectList.ToList()

        ' Apply text search filter
        If Not String.IsNullOrEmpty(txtSearch.Text) AndAlso txtSearch.Text <> "Search projects..." Then
            ' Both sides are lower-cased, so the search ignores case; the null-conditional checks
            ' skip a Nothing name, description or location instead of throwing.
            Dim searchText As String = txtSearch.Text.ToLower()
            filteredProjects = filteredProjects.Where(Function(p)
                                                          Return (p.ProjectName?.ToLower().Contains(searchText) IsNot Nothing AndAlso p.ProjectName.ToLower().Contains(searchText)) OrElse
                                                                 (p.Description?.ToLower().Contains(searchText) IsNot Nothing AndAlso p.Description.ToLower().Contains(searchText)) OrElse
                                                                 (p.Location?.ToLower().Contains(searchText) IsNot Nothing AndAlso p.Location.ToLower().Contains(searchText))
                                                      End Function).ToList()
        End If

        ' Apply state filter
        If cmbStateFilter.SelectedIndex > 0 Then
            ' The selected item is one of the State values collected in PopulateFilterDropdowns,
            ' so comparing it with p.State matches the same text exactly.
            Dim selectedState As String = cmbStateFilter.SelectedItem.ToString()

            filteredProjects = filteredProjects.Where(Function(p) p.State = selectedState).ToList()
        End If

        ' Apply pile type filter
        If cmbPileTypeFilter.SelectedIndex > 0 Then
            Dim selectedPileType As String = cmbPileTypeFilter.SelectedItem.ToString()

            filteredProjects = filteredProjects.Where(Function(p)
                                                          If Not String.IsNullOrEmpty(p.PileTypes) Then
                                                              ' Use a simpler, more reliable filtering approach
                                                              Dim pileTypes = ParsePileTypes(p.PileTypes)
                                                              ' Each project's PileTypes text is parsed again on
                                                              ' every filter pass, and the comparison ignores
                                                              ' case, so selecting "EP" matches a project whose
                                                              ' text holds "ep: 2".
                                                              Return pileTypes.Any(Function(pt) pt.Equals(selectedPileType, StringComparison.OrdinalIgnoreCase))
                                                          End If
                                                          Return False
                                                      End Function).ToList()
        End If

        ' Update data grid
        dgvProjects.DataSource = Nothing
        ' Clearing DataSource first drops the old binding before the new list is attached; the
        ' rebind raises DataBindingComplete, which relabels the row headers, and may change the
        ' selected row and with it selectedProject.
        dgvProjects.DataSource = filteredProjects
        dgvProjects.Refresh()

        ' Update status
        SetStatus($"Showing {filteredProjects.Count} of {projectList.Count} projects.")
    End Sub

    ''' <summary>
    ''' Handle search text change
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSearch.TextChanged
        ' Skips filtering until data has loaded, so typing or changing a filter before connecting
        ' leaves the empty grid alone.
        If projectList IsNot Nothing AndAlso projectList.Count > 0 Then
            ApplyFilters()
        End If
    End Sub

    ''' <summary>
    ''' Handle state filter change
    ''' </summary>
    Private Sub cmbStateFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbStateFilter.SelectedIndexChanged
        If projectList IsNot Nothing AndAlso projectList.Count > 0 Then
            ApplyFilters()
        End If
    End Sub

    ''' <summary>
    ''' Handle pile type filter change
    ''' </summary>
    Private Sub cmbPileTypeFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbPileTypeFilter.SelectedIndexChanged
        If projectList IsNot Nothing AndAlso projectList.Count > 0 Then
            ApplyFilters()
        End If
    End Sub

    ''' <summary>
    ''' Handle data grid selection change
    ''' </summary>
    Private Sub dgvProjects_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvProjects.SelectionChanged
        If dgvProjects.SelectedRows.Count > 0 Then
            ' The bound item is the ProjectSummary object in filteredProjects, so selectedProject
            ' refers to the same instance held in projectList.
            selectedProject = CType(dgvProjects.SelectedRows(0).DataBoundItem, ProjectSummary)
            btnImportSelected.Enabled = True
        Else
            selectedProject = Nothing
            btnImportSelected.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handle double-click on data grid row
    ''' </summary>
    Private Sub dgvProjects_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvProjects.CellDoubleClick
        ' RowIndex is -1 for the column header row, so double-clicking a header does not start an
        ' import.
        If e.RowIndex >= 0 Then
            ImportSelectedProject()
        End If
    End Sub

    ''' <summary>
    ''' Handle import selected project button
    ''' </summary>
    Private Sub btnImportSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportSelected.Click
        ImportSelectedProject()
    End Sub

    ''' <summary>
    ''' Import the selected project
    ''' </summary>
    Private Sub ImportSelectedProject()
        ' Does nothing when no row is selected; answering No leaves the dialog open with the same
        ' selection.
        If selectedProject IsNot Nothing Then
            Try
                ' Show confirmation message
                Dim result = MessageBox.Show(
                $"Project: {selectedProject.ProjectName}" & vbCrLf &
                $"Location: {selectedProject.Location}" & vbCrLf &
                $"Pile Count: {selectedProject.PileCount}" & vbCrLf &  ' Show pile count
                $"Load Tests: {selectedProject.LoadTestCount}" & vbCrLf &
                String.Format("Pile Types: {0}" & vbCrLf & vbCrLf & "Ready to import this project?", selectedProject.PileTypes),
                "Confirm Import",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Question
            )

                ' Close form with selected project if user confirms
                If result = DialogResult.Yes Then
                    ' The calling code will check SelectedProjectKey
                    Me.DialogResult = DialogResult.OK
                    ' The caller sees DialogResult OK and then reads SelectedProjectKey,
                    ' SelectedProjectInfo and ConnectionString from this form.
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show($"Error importing project: {ex.Message}",
                               "Import Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Set the status label text
    ''' </summary>
    Private Sub SetStatus(ByVal message As String)
        lblStatus.Text = message
        ' All database work runs on the UI thread, so DoEvents is what lets the label repaint
        ' between the per-project steps of LoadProjects.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Show or hide the progress bar
    ''' </summary>
    Private Sub ShowProgress(ByVal busy As Boolean)
        progressBar.Visible = busy
        If busy Then
            ' Marquee is used because the loading code reports no completion fraction, only that
            ' it is busy.
            progressBar.Style = ProgressBarStyle.Marquee
        Else
            progressBar.Style = ProgressBarStyle.Blocks
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Get the selected project key (for use by calling code)
    ''' </summary>
    Public ReadOnly Property SelectedProjectKey As Integer
        Get
            If selectedProject IsNot Nothing Then
                Return selectedProject.ProjectKey
            End If
            ' -1 signals that no project was selected.
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Get the selected project info (for use by calling code)
    ''' </summary>
    Public ReadOnly Property SelectedProjectInfo As ProjectSummary
        Get
            Return selectedProject
        End Get
    End Property

    ''' <summary>
    ''' Get the current connection string
    ''' </summary>
    Public ReadOnly Property ConnectionString As String
        Get
            ' Returns whatever text the box holds, even if no connection was ever made with it.
            Return txtConnection.Text
        End Get
    End Property

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        ' Sets the same Cancel result as the button's own DialogResult property before closing.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
