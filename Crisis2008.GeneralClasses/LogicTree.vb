' Manages a logic tree read from a text file that lists hazard-model data files, each with an
' integer weight, and combines the branches' hazard results into a single weighted output model.
' LogicTreeBranch holds the stored file/weight pairs. Each call to GetEnumerator builds a
' LogicTreeEnum that turns the weights into LogicTreeElement snapshots, each carrying a normalized
' probability. The ComputeCombination variants run in a fixed order: validate, compute any branch
' that lacks results, then read every branch's per-site results in grid order, sum them weighted
' by probability, and write the combined .gra, .b and .res files. Progress reaches listeners
' through events, with TerminaSitio relaying each model's site progress.
Imports System.IO
Imports Crisis2008.NewAttenuation.AttenuationInterfaces

''' <summary>Objeto que describem los arboles logicos </summary>
<Serializable()>
Public Class LogicTree
    Implements IEnumerable
    ''' <summary>
    ''' Set true only while the branch-computation loop runs and cleared before the combination
    ''' phase starts, so TimeElapsed and TimeRemaining report 0 during combination.
    ''' </summary>
    Public IsRunning As Boolean
    ''' <summary>
    ''' Checked before a combination starts and handed to each running model through TerminaSitio.
    ''' Every ComputeCombination variant resets it to False in its Finally block, so the next run
    ''' can start.
    ''' </summary>
    Public KillProcess As Boolean = False
#Region "Members"
    Private mvarFileName As String = ""
    Private mvarBranches As ArrayList = New ArrayList()
    ''' <summary>
    ''' Millisecond tick count captured when a combination starts; MinutesSinceStart measures from
    ''' it.
    ''' </summary>
    Private mvarIniTime As Double = 0
    ''' <summary>
    ''' Minutes from start to the end of the site loop, recorded only when a combination finishes
    ''' without an exception.
    ''' </summary>
    Private mvarComputationTime As Double = 0
    ''' <summary>
    ''' Branches whose results are ready in the current run, whether just computed or already
    ''' present on disk; TerminaSitio uses it to place overall progress.
    ''' </summary>
    Private mvarComputedBranches As Integer = 0
    ''' <summary>
    ''' Estimated minutes left, recomputed by TerminaSitio each time a model reports a finished
    ''' site.
    ''' </summary>
    Private mvarTimeRemaining As Double = 0

#End Region ' Members

    Public ReadOnly Property TotalComputationTime() As Double
        Get
            Return mvarComputationTime
        End Get
    End Property

    Public ReadOnly Property TimeRemaining() As Double
        Get
            ' The estimate is only meaningful while branches are being computed, so 0 is returned
            ' otherwise.
            If Me.IsRunning Then Return mvarTimeRemaining
            Return 0.0
        End Get
    End Property

    ''' <summary>
    ''' Parses one branch per non-blank line as "datafile, weight", splitting at the first comma.
    ''' Any line without a comma, any weight that does not parse as an integer, any negative weight
    ''' or any missing data file throws. The StreamReader is closed even then.
    ''' </summary>
    Shared Function ReadFile(ByVal fileName As String) As LogicTree
        If Not File.Exists(fileName) Then Throw New FileNotFoundException("Missing LTC file.", fileName)
        Dim resultado As New LogicTree()
        Dim reader As StreamReader = Nothing
        Try
            reader = File.OpenText(fileName)
            Dim line As String
            Do
                line = reader.ReadLine
                If (line Is Nothing) Then Exit Do
                If line.Trim.Length = 0 Then Continue Do
                'parse the line
                Dim idx As Integer = line.IndexOf(",")
                If idx = -1 Then Throw New InvalidDataException("Missing weigth in line: '" & line & "'.")
                Dim _fileName As String = line.Substring(0, idx).Trim
                ' Integer.Parse tolerates the spaces around the number, so a line such as "a.dat ,
                ' 3" written by SaveToFile reads back as weight 3.
                Dim _weigth As Integer = Integer.Parse(line.Substring(idx + 1))
                Dim branch As New LogicTree.LogicTreeBranch(_fileName, _weigth)
                ' This goes through the private overload, so duplicate file names in the input
                ' file are not rejected, unlike the public addBranch.
                resultado.addBranch(branch)
            Loop
        Finally
            If Not reader Is Nothing Then reader.Close()
        End Try
        ' The file name is stored only after every line has parsed, so a failed read never returns
        ' a tree.
        resultado.mvarFileName = fileName
        Return resultado
    End Function

    ''' <summary>
    ''' Compares a candidate model (hm2) against the base model (hazMod) on grid, number of
    ''' intensity points, spectral ordinates, time frames, intensity units and the physical
    ''' dimension of the first attenuation model. Every message is prefixed with the candidate's
    ''' name, and an empty list means the two models can be combined.
    ''' </summary>
    Public Shared Function ValidateLTCCompatibility(ByVal hazMod As HazardModel, ByVal hm2 As HazardModel) As ArrayList
        Dim resust As New ArrayList
        Dim header As String = "Model " & hm2.DataFileWithoutPathAndExtension & ": "
        'GRID
        For Each currStr As String In hazMod.ComputationalGrid.IsEqualTo(hm2.ComputationalGrid)
            resust.Add(header & currStr)
        Next
        'NUM INT POINTS
        If hazMod.NumIntensityPoints <> hm2.NumIntensityPoints Then resust.Add(header & "Number of intensity points has not the right value")
        'PERIODS & SPECTRAL ORDINATES
        If hazMod.NumPeriods <> hm2.NumPeriods Then
            resust.Add(header & "Number of periods has not the right value")
        Else
            ' Ordinates are compared one by one only when the period counts match, so indexes
            ' 1..NumPeriods exist in both models.
            For i As Integer = 1 To hazMod.NumPeriods
                Dim resSO = hazMod.Ospec(i).ComparedTo(hm2.Ospec(i))
                If resSO.Count > 0 Then
                    Dim hd As String = " Spectral ordinate " & i & ", "
                    For j As Integer = 1 To resSO.Count
                        resust.Add(header & hd & resSO.Item(j - 1).ToString)
                    Next
                End If
            Next
        End If
        'NUM TIME FRAMES
        If hazMod.NumTimeFrames <> hm2.NumTimeFrames Then
            resust.Add(header & "Number of time frames has not the right value")
        Else
            For f As Integer = 1 To hazMod.NumTimeFrames
                ' The default property of HazardModel is indexed by time frame here; each frame
                ' value must match exactly.
                If hazMod(f) <> hm2(f) Then resust.Add(header & " Time frame " & f & " has not the right value")
            Next
        End If
        'UNITS
        If hazMod.Units.Trim.ToUpper <> hm2.Units.Trim.ToUpper Then resust.Add(header & " Intensity units are not the same than those of base hazard model")
        ' Only the first attenuation model of each side is compared, and both must implement
        ' IInnerAttenuationModel or the CType conversion throws InvalidCastException.
        If Not CType(hazMod.AttMod(1), IInnerAttenuationModel).PhysicalDimension.Equals(CType(hm2.AttMod(1), IInnerAttenuationModel).PhysicalDimension) Then
            resust.Add(header & " The dimensions of GMPE are not equal to those in the base hazard model (" & CType(hazMod.AttMod(1), IInnerAttenuationModel).PhysicalDimension.name & ")")
        End If
        Return resust
    End Function

    Public ReadOnly Property TimeElapsed() As Double
        Get
            If Me.IsRunning Then
                Return MinutesSinceStart
            Else
                Return 0.0
            End If
        End Get
    End Property

    Private ReadOnly Property MinutesSinceStart() As Double
        Get
            ' TickCount is in milliseconds, so 90000 ms since mvarIniTime gives 90000 / 1000 / 60
            ' = 1.5 minutes.
            Return (My.Computer.Clock.TickCount - mvarIniTime) / 1000 / 60
        End Get
    End Property


#Region " FileName Property "
    Public ReadOnly Property FileName() As String
        Get
            Return mvarFileName
        End Get
    End Property


#End Region ' FileName Property

    ''' <summary>
    ''' Overwrites the file the tree was read from or last saved to; it throws if no name has been
    ''' set yet.
    ''' </summary>
    Public Sub SaveToFile()
        If Me.FileName.Length = 0 Then Throw New InvalidOperationException("File name not set")
        Me.SaveToFile(Me.FileName, True)
    End Sub

    Public Sub SaveToFile(ByVal fileName As String, ByVal overWrite As Boolean)
        ' With overWrite False, an existing target raises IOException before anything is written.
        If File.Exists(fileName) And Not overWrite Then Throw New IOException("File already present: " & fileName)
        Dim writer As StreamWriter = Nothing
        Try
            writer = File.CreateText(fileName)
            For Each branch As LogicTree.LogicTreeBranch In Me.mvarBranches
                ' Writes the "name , weight" format that ReadFile parses back, one branch per line
                ' in list order.
                writer.WriteLine(branch.FileName & " , " & branch.Weigth)
            Next
            writer.Flush()
        Finally
            If Not writer Is Nothing Then writer.Close()
        End Try
        ' After a successful write the tree adopts the new name, so the parameterless SaveToFile
        ' targets it next time.
        If Not fileName.Equals(Me.FileName) Then mvarFileName = fileName
    End Sub

    ''' <summary>
    ''' A negative position, including the default -1, appends. A position equal to Count also ends
    ''' up at the tail through Insert, and anything beyond Count throws.
    ''' </summary>
    Private Sub addBranch(ByVal newBranch As LogicTree.LogicTreeBranch, Optional ByVal position As Integer = -1)
        If position > Me.mvarBranches.Count Then Throw New ArgumentOutOfRangeException("position", position, "Currently are present only " & Me.mvarBranches.Count & " elemets.")
        If position < 0 Then
            Me.mvarBranches.Add(newBranch)
        Else
            Me.mvarBranches.Insert(position, newBranch)
        End If
    End Sub

    ''' <summary>
    ''' Rejects a file name already present (exact, case-sensitive match) before building the
    ''' branch. The branch constructor also throws if the data file does not exist or the weight is
    ''' negative.
    ''' </summary>
    Public Sub addBranch(ByVal newBranchFileName As String, ByVal weigth As Integer, Optional ByVal position As Integer = -1)
        For Each branch As LogicTree.LogicTreeBranch In Me.mvarBranches
            If branch.FileName.Equals(newBranchFileName) Then
                Throw New ArgumentException("Branch file already exists in the structure: " & newBranchFileName)
            End If
        Next
        Dim newBranch As New LogicTree.LogicTreeBranch(newBranchFileName, weigth)
        Me.addBranch(newBranch, position)
    End Sub

    '# Si no esta lo rompo 
    Public Sub removeBranch(ByVal branchFileName As String)
        ' Removes the first branch whose file name matches; a name not in the tree throws
        ' ArgumentException.
        For Each branch As LogicTree.LogicTreeBranch In Me.mvarBranches
            If branch.FileName = branchFileName Then
                Me.mvarBranches.Remove(branch)
                ' Returning right after Remove matters: continuing the For Each over the modified
                ' ArrayList would throw InvalidOperationException.
                Return
            End If
        Next
        Throw New ArgumentException("Branch not in the logic tree: " & branchFileName)
    End Sub

    ''' <summary>
    ''' Each call builds a fresh enumerator whose probabilities reflect the weights at that moment.
    ''' Descriptors stored on its elements therefore live only as long as that enumerator is reused.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New LogicTreeEnum(Me.mvarBranches)
    End Function

    ''' <summary>
    ''' Reads every branch's data file and collects read errors and data-validation warnings. The
    ''' first branch that reads and validates cleanly becomes the base that every later clean branch
    ''' is checked against with ValidateLTCCompatibility. An empty list means the tree can be
    ''' combined.
    ''' </summary>
    Public Function Validate() As ArrayList
        Dim resultado As New ArrayList
        Dim first As Boolean = True
        Dim firstHM As HazardModel = Nothing
        For Each currElement As LogicTree.LogicTreeElement In Me
            Dim hazMod As New HazardModel
            Dim err() As String = hazMod.ReadDataFile(currElement.FileName)
            ' ReadDataFile returns an array whose upper bound is 0 when reading succeeded;
            ' elements 1..UBound hold the error messages.
            If UBound(err) = 0 Then
                'Lectura del fichero bien
                Dim warns As New ArrayList
                warns = hazMod.ValidateData
                If warns.Count > 0 Then
                    resultado.Add("Invalid values in datafile " & currElement.FileName & ":")
                    For i As Integer = 1 To warns.Count
                        resultado.Add("   " & warns.Item(i - 1).ToString)
                    Next
                Else
                    ' Branches with read errors or validation warnings never become the base and
                    ' are not compared, so the compatibility checks cover only clean branches.
                    If first Then
                        first = False
                        firstHM = hazMod
                    Else
                        Dim warns2 As ArrayList = LogicTree.ValidateLTCCompatibility(firstHM, hazMod)
                        If warns2.Count > 0 Then
                            For i As Integer = 1 To warns2.Count
                                resultado.Add(warns2.Item(i - 1).ToString)
                            Next
                        End If
                    End If
                End If
            Else
                resultado.Add("Errors while reading datafile " & currElement.FileName & ":")
                For i As Integer = 1 To UBound(err)
                    resultado.Add("  " & err(i))
                Next
            End If
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Combines branches by re-reading each branch's .gra text file site by site. Validation errors
    ''' come back as the result without any computation. Run-time failures are caught, and their
    ''' messages come back the same way, so an empty list means success.
    ''' </summary>
    <Obsolete("Please replace this function with the newer ComputeCombinationV3")>
    Public Function ComputeCombination() As ArrayList
        Dim resultado As New ArrayList

        If Me.KillProcess Then
            resultado.Add("Process did not start because KillProcess=true")
            Return resultado
        End If

        RaiseEvent ProgressMsg("Validation starts")
        ' The combination needs every branch to share grid, periods, intensity points and time
        ' frames, so it stops on any validation message.
        resultado = Me.Validate
        If resultado.Count > 0 Then Return resultado
        resultado.Clear()

        Dim avisos As New ArrayList

        Dim firstHazMod As New HazardModel
        Dim enumerator As IEnumerator = Me.GetEnumerator
        Dim first As Boolean = True
        Dim mBinFiles(0) As Integer
        Dim FileGra As Integer


        Try
            Me.IsRunning = True
            ' Marks the start for TimeElapsed, TimeRemaining and TotalComputationTime; the branch
            ' counter restarts so TerminaSitio's progress starts at 0.
            mvarIniTime = My.Computer.Clock.TickCount
            mvarComputedBranches = 0
            Do While enumerator.MoveNext
                Dim curLet As LogicTree.LogicTreeElement = enumerator.Current

                Dim model = New HazardModel
                ' Each branch model reports finished sites to TerminaSitio, which turns them into
                ' overall progress and passes KillProcess back.
                AddHandler model.SiteIsFinished, AddressOf TerminaSitio

                model.ReadDataFile(curLet.FileName)

                'Verificamos que el modelo es computable.
                Dim warns As ArrayList = model.ValidateGMPERange
                ' Range warnings do not stop the run; they are kept and written to the .res file
                ' at the end.
                If warns.Count > 0 Then
                    avisos.Add("Magnitude-distance range warnings for hazard model " & model.DataFile & ": ")
                    For Each warning As Object In warns
                        avisos.Add("    " & warning.ToString)
                    Next
                    avisos.Add("  ")
                End If


                ' RUN model ------------------------------------------------
                If Not model.IsElaborationCompleted Or Not IO.File.Exists(curLet.GraFileName) Then
                    ' Requests .gra output from the branch run; a branch is run only when its
                    ' model is not finished or its .gra file is missing, so existing results are
                    ' reused.
                    model.FileGra = 1

                    RaiseEvent ProgressMsg("Computation in progress of logic-tree branch " & curLet.FileName)

                    RaiseEvent StartModelExecution(model.DataFileWithoutPath)

                    Dim computedStatus = model.ComputeHazardForGrid(False)


                    ' A status of -1 (cancelled) or -2 (errors) removes the branch's binary files
                    ' and aborts the whole combination; the thrown message becomes the method's
                    ' result through the Catch.
                    If computedStatus = -1 Then
                        Me.IsRunning = False
                        model.DeleteBFiles()
                        Throw New Exception("Execution of file " & curLet.FileName & " was cancelled by the user. LTC will not be performed")
                    End If
                    If computedStatus = -2 Then
                        Me.IsRunning = False
                        model.DeleteBFiles()
                        Throw New Exception("Errors during execution of file " & curLet.FileName & ". LTC will not be performed")
                    End If
                End If


                ' The first branch's model becomes the template for the combined output, supplying
                ' the grid, periods, intensity points and time frames.
                If first Then
                    first = False
                    firstHazMod = model
                End If
                Me.mvarComputedBranches += 1

            Loop
            Me.IsRunning = False

            If resultado.Count > 0 Then Return resultado

            RaiseEvent ProgressMsg("All branches ready. Combination starts")

            ' Open all GRA files
            Dim outputDataFile As String = Crisis2008.Text.Text.QuitaExtension(Me.FileName) & "_Ltc.dat"
            ' Redirects the template to "<tree name>_Ltc.dat", so the output files sit beside the
            ' logic-tree file and leave the first branch's files alone.
            firstHazMod.SetDataFile(outputDataFile)
            ' Only .gra output is switched on for the combined model; the other outputs are turned
            ' off before it is saved.
            firstHazMod.FileGra = 1
            firstHazMod.FileFue = 0
            firstHazMod.FileRes = 0
            firstHazMod.FileSmx = 0
            firstHazMod.TitGen = "Logic-tree combination described in file " & Me.FileName

            ' The same enumerator is rewound rather than recreated, so the graFileDescriptor
            ' values set below stay attached to the elements used in the site loop.
            enumerator.Reset()

            Do While enumerator.MoveNext
                Dim curLet As LogicTree.LogicTreeElement = enumerator.Current
                curLet.graFileDescriptor = FreeFile()
                FileOpen(curLet.graFileDescriptor, curLet.GraFileName, OpenMode.Input, OpenAccess.Read)
                ' Skips the six header lines of each branch .gra so every file is positioned at
                ' its first site block.
                For i As Integer = 1 To 6
                    LineInput(curLet.graFileDescriptor)
                Next
            Loop

            FileGra = FreeFile()
            FileOpen(FileGra, firstHazMod.DataFileWithoutExtension & ".gra", OpenMode.Output, OpenAccess.Write)


            ' Index 0 is left unused; slots 1..NumPeriods hold one binary output file per period.
            ReDim mBinFiles(firstHazMod.NumPeriods)
            For i As Integer = 1 To firstHazMod.NumPeriods
                mBinFiles(i) = FreeFile()
                FileOpen(mBinFiles(i), firstHazMod.DataFileWithoutExtension & ".b" & i.ToString.Trim, OpenMode.Binary, OpenAccess.Write)
            Next


            'Sites counter
            Dim sitesCounter As Integer = 0

            ' Sites are visited longitude-major, then latitude, and every branch file is read in
            ' this same order.
            For iLon As Integer = 1 To firstHazMod.ComputationalGrid.Nx
                For iLat As Integer = 1 To firstHazMod.ComputationalGrid.Ny

                    Dim lon As Double = firstHazMod.ComputationalGrid.Longitud(iLon)
                    Dim lat As Double = firstHazMod.ComputationalGrid.Latitud(iLat)
                    Dim mp As New Crisis.Geometry.PointType(lon, lat, 0)
                    Dim currentHazardResults As HazardResults

                    ' Branch .gra blocks are read only for sites where PuntoFueCalculado is true,
                    ' so the reading assumes each branch .gra lists just those sites in this
                    ' order.
                    If firstHazMod.ComputationalGrid.PuntoFueCalculado(mp) Then
                        Dim currentSite As String = firstHazMod.ComputationalGrid.SitioToString(iLon, iLat)
                        Dim hz As HazardResults = Nothing
                        currentHazardResults = New HazardResults(0, firstHazMod.NumIntensityPoints, firstHazMod.NumPeriods, firstHazMod.NumTimeFrames, HazardModel.SmxNeps, True)

                        ' The enumerator is rewound for every site, and each branch advances its
                        ' own .gra file by one site block.
                        enumerator.Reset()
                        Do While enumerator.MoveNext
                            Dim curPA As LogicTreeElement = enumerator.Current
                            hz = Me.getHazardResultsFromGra(curPA.graFileDescriptor, firstHazMod.NumIntensityPoints, firstHazMod.NumPeriods, firstHazMod.NumTimeFrames, HazardModel.SmxNeps)

                            'Añado a currentHazardResults
                            For j = 1 To firstHazMod.NumPeriods
                                For ll = 1 To firstHazMod.NumIntensityPoints
                                    For k = 1 To firstHazMod.NumTimeFrames
                                        ' Adds the branch's complement weighted by its
                                        ' probability. With probabilities 0.75 and 0.25 and branch
                                        ' values 0.9 and 0.8, the contributions are 0.75·0.1 =
                                        ' 0.075 and 0.25·0.2 = 0.05, so 0.125 is added in total.
                                        currentHazardResults.NONExceedanceProb(0, ll, j, k) = currentHazardResults.NONExceedanceProb(0, ll, j, k) + (1 - hz.NONExceedanceProb(0, ll, j, k)) * curPA.Probability
                                    Next
                                Next
                            Next
                        Loop
                        firstHazMod.PrintGraResults(currentSite, currentHazardResults, FileGra)
                    Else
                        ' Sites outside the computed area still get a results record (built with
                        ' the False flag), so the binary files hold one entry per grid site.
                        currentHazardResults = New HazardResults(0, firstHazMod.NumIntensityPoints, firstHazMod.NumPeriods, firstHazMod.NumTimeFrames, HazardModel.SmxNeps, False)
                    End If

                    currentHazardResults.WriteToBinaryFiles(mBinFiles)

                    'Updates the sites counter.
                    sitesCounter += 1
                    ' Reports progress for every site; V2 and V3 throttle this.
                    RaiseEvent ProgressSites(sitesCounter / firstHazMod.ComputationalGrid.TotalNumberOfSites * 100, 0, 0)
                Next
            Next
            ' Recorded only when the site loop completes; an exception skips it.
            mvarComputationTime = Me.MinutesSinceStart
            RaiseEvent ProgressMsg("Combination is finished")
            Me.WriteLTCToResFile(avisos)

            ' Saves the template model under the _Ltc.dat name, describing the combined outputs.
            firstHazMod.SaveDataFile(False, True)


        Catch ex As Exception
            ' Any failure, including a cancelled or failed branch, is returned as a message
            ' instead of propagating.
            resultado.Add(ex.Message)
        Finally
            ' Cleanup runs on success and on failure: run flags are reset and every file number
            ' this method opened is closed.
            Me.KillProcess = False
            Me.IsRunning = False
            enumerator.Reset()
            Do While enumerator.MoveNext
                Dim branchElement As LogicTreeElement = enumerator.Current
                ' A descriptor of 0 means that branch's .gra was never opened, for example when
                ' the failure came before the opening loop.
                If branchElement.graFileDescriptor > 0 Then
                    FileClose({branchElement.graFileDescriptor})
                End If
            Loop

            If FileGra > 0 Then FileClose({FileGra})

            ' If the failure came before ReDim, mBinFiles still has upper bound 0 and this loop
            ' does nothing.
            For i As Integer = 1 To UBound(mBinFiles)
                If mBinFiles(i) > 0 Then
                    FileClose({mBinFiles(i)})
                End If
            Next
        End Try

        Return resultado
    End Function


    ''' <summary>
    ''' Same phases as ComputeCombination, but it reads each branch's per-period .b binary files
    ''' instead of the .gra text. Every grid site is therefore read and written, and the .gra output
    ''' is printed only for computed sites.
    ''' </summary>
    <Obsolete("Please replace this function with the newer ComputeCombinationV3")>
    Public Function ComputeCombinationV2() As ArrayList
        Dim resultado As New ArrayList

        If Me.KillProcess Then
            resultado.Add("Process did not start because KillProcess=true")
            Return resultado
        End If

        RaiseEvent ProgressMsg("Validation starts")
        resultado = Me.Validate
        If resultado.Count > 0 Then Return resultado
        resultado.Clear()

        Dim avisos As New ArrayList

        Dim firstHazMod As New HazardModel
        Dim enumerator As IEnumerator = Me.GetEnumerator
        Dim first As Boolean = True
        Dim mBinFiles(0) As Integer
        Dim myBinFiles(0, 0) As Integer
        Dim FileGra As Integer


        Try
            Me.IsRunning = True
            mvarIniTime = My.Computer.Clock.TickCount
            mvarComputedBranches = 0
            Do While enumerator.MoveNext
                Dim curLet As LogicTree.LogicTreeElement = enumerator.Current

                Dim model = New HazardModel
                AddHandler model.SiteIsFinished, AddressOf TerminaSitio

                model.ReadDataFile(curLet.FileName)

                'Verificamos que el modelo es computable.
                Dim warns As ArrayList = model.ValidateGMPERange
                If warns.Count > 0 Then
                    avisos.Add("Magnitude-distance range warnings for hazard model " & model.DataFile & ": ")
                    For Each warning As Object In warns
                        avisos.Add("    " & warning.ToString)
                    Next
                    avisos.Add("  ")
                End If


                ' RUN model ------------------------------------------------
                If Not model.IsElaborationCompleted Or Not IO.File.Exists(curLet.GraFileName) Then
                    model.FileGra = 1

                    RaiseEvent ProgressMsg("Computation in progress of logic-tree branch " & curLet.FileName)

                    RaiseEvent StartModelExecution(model.DataFileWithoutPath)

                    Dim computedStatus = model.ComputeHazardForGrid(False)


                    If computedStatus = -1 Then
                        Me.IsRunning = False
                        model.DeleteBFiles()
                        Throw New Exception("Execution of file " & curLet.FileName & " was cancelled by the user. LTC will not be performed")
                    End If
                    If computedStatus = -2 Then
                        Me.IsRunning = False
                        model.DeleteBFiles()
                        Throw New Exception("Errors during execution of file " & curLet.FileName & ". LTC will not be performed")
                    End If
                End If


                If first Then
                    first = False
                    firstHazMod = model
                End If
                Me.mvarComputedBranches += 1

            Loop
            Me.IsRunning = False

            If resultado.Count > 0 Then Return resultado

            RaiseEvent ProgressMsg("All branches ready. Combination starts")

            Dim outputDataFile As String = Crisis2008.Text.Text.QuitaExtension(Me.FileName) & "_Ltc.dat"
            firstHazMod.SetDataFile(outputDataFile)
            firstHazMod.FileGra = 1
            firstHazMod.FileFue = 0
            firstHazMod.FileRes = 0
            firstHazMod.FileSmx = 0
            firstHazMod.TitGen = "Logic-tree combination described in file " & Me.FileName

            ' One file number per period and branch, both 1-based; row 0 and column 0 stay unused.
            ReDim myBinFiles(firstHazMod.NumPeriods, Me.NumBranches)
            enumerator.Reset()
            Dim numBranch As Integer = 0

            Do While enumerator.MoveNext

                numBranch += 1
                Dim curPA As LogicTree.LogicTreeElement = enumerator.Current

                For i As Integer = 1 To firstHazMod.NumPeriods
                    myBinFiles(i, numBranch) = FreeFile()
                    ' BinFileName gives "<branch name>.b<period>"; the files are opened shared and
                    ' read-only.
                    FileOpen(myBinFiles(i, numBranch), curPA(i), OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                Next
            Loop

            ' The output .gra is opened through the template model, under its new _Ltc name.
            FileGra = firstHazMod.OpenCRISISFile("gra")

            ReDim mBinFiles(firstHazMod.NumPeriods)
            For i As Integer = 1 To firstHazMod.NumPeriods
                mBinFiles(i) = FreeFile()
                FileOpen(mBinFiles(i), firstHazMod.DataFileWithoutExtension & ".b" & i.ToString.Trim, OpenMode.Binary, OpenAccess.Write)
            Next


            'Sites counter
            Dim sitesCounter As Integer = 0
            ' Integer division sets the progress step; for 250 sites, tamP = 250 \ 100 + 1 = 3, so
            ' an event fires every third site, and for 50 sites every site.
            Dim tamP = firstHazMod.ComputationalGrid.TotalNumberOfSites \ 100 + 1

            For iLon As Integer = 1 To firstHazMod.ComputationalGrid.Nx
                For iLat As Integer = 1 To firstHazMod.ComputationalGrid.Ny

                    ' Unlike the .gra reader, the binary files hold a record for every site, so
                    ' every branch is read at each site to keep all files in step.
                    Dim currentHazardResults As New HazardResults(0, firstHazMod.NumIntensityPoints, firstHazMod.NumPeriods, firstHazMod.NumTimeFrames, HazardModel.SmxNeps, True)

                    enumerator.Reset()
                    numBranch = 0
                    Do While enumerator.MoveNext
                        numBranch += 1
                        Dim curPA As LogicTreeElement = enumerator.Current

                        ' Reads this site's values for branch numBranch from its period files,
                        ' advancing them by one site.
                        Dim hz As HazardResults = Me.getHazardResultsFromBin(numBranch, myBinFiles, firstHazMod.NumIntensityPoints, firstHazMod.NumPeriods, firstHazMod.NumTimeFrames, HazardModel.SmxNeps)

                        'Añado a currentHazardResults
                        For j = 1 To firstHazMod.NumPeriods
                            For ll = 1 To firstHazMod.NumIntensityPoints
                                For k = 1 To firstHazMod.NumTimeFrames
                                    currentHazardResults.NONExceedanceProb(0, ll, j, k) = currentHazardResults.NONExceedanceProb(0, ll, j, k) + (1 - hz.NONExceedanceProb(0, ll, j, k)) * curPA.Probability
                                Next
                            Next
                        Next
                    Loop
                    ' Combined results go to the binary files for every site, in the same layout
                    ' the branch files are read in.
                    currentHazardResults.WriteToBinaryFiles(mBinFiles)
                    Dim lon As Double = firstHazMod.ComputationalGrid.Longitud(iLon)
                    Dim lat As Double = firstHazMod.ComputationalGrid.Latitud(iLat)
                    Dim mp As New Crisis.Geometry.PointType(lon, lat, 0)
                    Dim currentSite As String = firstHazMod.ComputationalGrid.SitioToString(iLon, iLat)
                    ' The text .gra output is written only for sites that PuntoFueCalculado
                    ' reports as computed.
                    If firstHazMod.ComputationalGrid.PuntoFueCalculado(mp) Then
                        firstHazMod.PrintGraResults(currentSite, currentHazardResults, FileGra)

                    End If

                    'Updates the sites counter.
                    sitesCounter += 1
                    If (sitesCounter Mod tamP = 0) Then
                        RaiseEvent ProgressSites(sitesCounter / firstHazMod.ComputationalGrid.TotalNumberOfSites * 100, 0, 0)
                    End If
                Next
            Next
            ' Throttling may skip the last step, so 100% is reported explicitly.
            RaiseEvent ProgressSites(100, 0, 0)
            mvarComputationTime = Me.MinutesSinceStart
            RaiseEvent ProgressMsg("Combination is finished")
            Me.WriteLTCToResFile(avisos)

            firstHazMod.SaveDataFile(False, True)

        Catch ex As Exception
            resultado.Add(ex.Message)
        Finally
            Me.KillProcess = False
            Me.IsRunning = False
            enumerator.Reset()
            Do While enumerator.MoveNext
                Dim branchElement As LogicTreeElement = enumerator.Current
                If branchElement.graFileDescriptor > 0 Then
                    FileClose({branchElement.graFileDescriptor})
                End If
            Loop

            If FileGra > 0 Then FileClose({FileGra})

            For i As Integer = 1 To UBound(mBinFiles)
                If mBinFiles(i) > 0 Then
                    FileClose({mBinFiles(i)})
                End If
            Next


            enumerator.Reset()
            Dim numBranch As Integer = 0
            Do While enumerator.MoveNext
                numBranch += 1
                Dim curPA As LogicTreeElement = enumerator.Current
                ' If the failure came before ReDim, the array is still (0,0); these bounds stop
                ' the loop before indexing past it.
                If numBranch > UBound(myBinFiles, 2) Then Exit Do
                For i As Integer = 1 To Math.Min(firstHazMod.NumPeriods, UBound(myBinFiles, 1))
                    If myBinFiles(i, numBranch) > 0 Then
                        FileClose({myBinFiles(i, numBranch)})
                    End If
                Next
            Loop
        End Try

        Return resultado
    End Function


    ''' <summary>
    ''' Same flow as ComputeCombinationV2, but branch period files are read through BinaryReader
    ''' streams. With forceRecomputation True, every branch is recomputed even when its model is
    ''' finished and its .gra exists.
    ''' </summary>
    Public Function ComputeCombinationV3(Optional forceRecomputation As Boolean = False) As ArrayList
        Dim resultado As New ArrayList

        If Me.KillProcess Then
            resultado.Add("Process did not start because KillProcess=true")
            Return resultado
        End If

        RaiseEvent ProgressMsg("Validation starts")
        resultado = Me.Validate
        If resultado.Count > 0 Then Return resultado
        resultado.Clear()

        Dim avisos As New ArrayList

        Dim firstHazMod As New HazardModel
        Dim enumerator As IEnumerator = Me.GetEnumerator
        Dim first As Boolean = True
        Dim mBinFiles(0) As Integer
        Dim myBinFiles(0, 0) As BinaryReader
        Dim FileGra As Integer


        Try
            Me.IsRunning = True
            mvarIniTime = My.Computer.Clock.TickCount
            mvarComputedBranches = 0
            Do While enumerator.MoveNext
                Dim curLet As LogicTree.LogicTreeElement = enumerator.Current

                Dim model = New HazardModel
                AddHandler model.SiteIsFinished, AddressOf TerminaSitio

                model.ReadDataFile(curLet.FileName)

                'Verificamos que el modelo es computable.
                Dim warns As ArrayList = model.ValidateGMPERange
                If warns.Count > 0 Then
                    avisos.Add("Magnitude-distance range warnings for hazard model " & model.DataFile & ": ")
                    For Each warning As Object In warns
                        avisos.Add("    " & warning.ToString)
                    Next
                    avisos.Add("  ")
                End If


                ' RUN model ------------------------------------------------
                If (Not model.IsElaborationCompleted) Or (Not IO.File.Exists(curLet.GraFileName)) Or forceRecomputation Then
                    ' Also reached for every branch when forceRecomputation is set, overwriting
                    ' earlier branch results.
                    model.FileGra = 1

                    RaiseEvent ProgressMsg("Computation in progress of logic-tree branch " & curLet.FileName)

                    RaiseEvent StartModelExecution(model.DataFileWithoutPath)

                    Dim computedStatus = model.ComputeHazardForGrid(False)


                    If computedStatus = -1 Then
                        Me.IsRunning = False
                        model.DeleteBFiles()
                        Throw New Exception("Execution of file " & curLet.FileName & " was cancelled by the user. LTC will not be performed")
                    End If
                    If computedStatus = -2 Then
                        Me.IsRunning = False
                        model.DeleteBFiles()
                        Throw New Exception("Errors during execution of file " & curLet.FileName & ". LTC will not be performed")
                    End If
                End If


                If first Then
                    first = False
                    firstHazMod = model
                End If
                Me.mvarComputedBranches += 1

            Loop
            Me.IsRunning = False

            If resultado.Count > 0 Then Return resultado

            RaiseEvent ProgressMsg("All branches ready. Combination starts")

            Dim outputDataFile As String = Crisis2008.Text.Text.QuitaExtension(Me.FileName) & "_Ltc.dat"
            firstHazMod.SetDataFile(outputDataFile)
            firstHazMod.FileGra = 1
            firstHazMod.FileFue = 0
            firstHazMod.FileRes = 0
            firstHazMod.FileSmx = 0
            firstHazMod.TitGen = "Logic-tree combination described in file " & Me.FileName

            ReDim myBinFiles(firstHazMod.NumPeriods, Me.NumBranches)
            enumerator.Reset()
            Dim numBranch As Integer = 0

            Do While enumerator.MoveNext

                numBranch += 1
                Dim curPA As LogicTree.LogicTreeElement = enumerator.Current

                For i As Integer = 1 To firstHazMod.NumPeriods
                    ' FileMode.Open requires every branch's .b file for every period of the
                    ' template to exist; a missing one throws and ends the run through the Catch.
                    Dim readingFlow As New FileStream(curPA(i), FileMode.Open, FileAccess.Read)
                    myBinFiles(i, numBranch) = New BinaryReader(readingFlow)
                Next
            Loop

            FileGra = firstHazMod.OpenCRISISFile("gra")

            ReDim mBinFiles(firstHazMod.NumPeriods)
            For i As Integer = 1 To firstHazMod.NumPeriods
                mBinFiles(i) = FreeFile()
                FileOpen(mBinFiles(i), firstHazMod.DataFileWithoutExtension & ".b" & i.ToString.Trim, OpenMode.Binary, OpenAccess.Write)
            Next


            'Sites counter
            Dim sitesCounter As Integer = 0
            Dim tamP = firstHazMod.ComputationalGrid.TotalNumberOfSites \ 100 + 1

            For iLon As Integer = 1 To firstHazMod.ComputationalGrid.Nx
                For iLat As Integer = 1 To firstHazMod.ComputationalGrid.Ny

                    Dim currentHazardResults As New HazardResults(0, firstHazMod.NumIntensityPoints, firstHazMod.NumPeriods, firstHazMod.NumTimeFrames, HazardModel.SmxNeps, True)

                    enumerator.Reset()
                    numBranch = 0
                    Do While enumerator.MoveNext
                        numBranch += 1
                        Dim curPA As LogicTreeElement = enumerator.Current

                        ' Each reader advances by NumTimeFrames × NumIntensityPoints singles for
                        ' this branch and site.
                        Dim hz As HazardResults = Me.getHazardResultsFromBinaryReaders(numBranch, myBinFiles, firstHazMod.NumIntensityPoints, firstHazMod.NumPeriods, firstHazMod.NumTimeFrames, HazardModel.SmxNeps)

                        'Añado a currentHazardResults
                        For j = 1 To firstHazMod.NumPeriods
                            For ll = 1 To firstHazMod.NumIntensityPoints
                                For k = 1 To firstHazMod.NumTimeFrames
                                    currentHazardResults.NONExceedanceProb(0, ll, j, k) = currentHazardResults.NONExceedanceProb(0, ll, j, k) + (1 - hz.NONExceedanceProb(0, ll, j, k)) * curPA.Probability
                                Next
                            Next
                        Next
                    Loop
                    currentHazardResults.WriteToBinaryFiles(mBinFiles)


                    Dim lon As Double = firstHazMod.ComputationalGrid.Longitud(iLon)
                    Dim lat As Double = firstHazMod.ComputationalGrid.Latitud(iLat)

                    Dim mp As New Crisis.Geometry.PointType(lon, lat, 0)

                    Dim currentSite As String = firstHazMod.ComputationalGrid.SitioToString(iLon, iLat)
                    If firstHazMod.ComputationalGrid.PuntoFueCalculado(mp) Then
                        firstHazMod.PrintGraResults(currentSite, currentHazardResults, FileGra)
                    End If

                    'Updates the sites counter.
                    sitesCounter += 1
                    If (sitesCounter Mod tamP = 0) Then
                        RaiseEvent ProgressSites(sitesCounter / firstHazMod.ComputationalGrid.TotalNumberOfSites * 100, 0, 0)
                    End If
                Next
            Next
            RaiseEvent ProgressSites(100, 0, 0)
            mvarComputationTime = Me.MinutesSinceStart
            RaiseEvent ProgressMsg("Combination is finished")
            Me.WriteLTCToResFile(avisos)

            firstHazMod.SaveDataFile(False, True)

        Catch ex As Exception
            resultado.Add(ex.Message)
        Finally
            Me.KillProcess = False
            Me.IsRunning = False
            enumerator.Reset()
            Do While enumerator.MoveNext
                Dim branchElement As LogicTreeElement = enumerator.Current
                If branchElement.graFileDescriptor > 0 Then
                    FileClose({branchElement.graFileDescriptor})
                End If
            Loop

            If FileGra > 0 Then FileClose({FileGra})

            For i As Integer = 1 To UBound(mBinFiles)
                If mBinFiles(i) > 0 Then
                    FileClose({mBinFiles(i)})
                End If
            Next


            enumerator.Reset()
            Dim numBranch As Integer = 0
            Do While enumerator.MoveNext
                numBranch += 1
                Dim curPA As LogicTreeElement = enumerator.Current
                ' The bounds checks let cleanup run safely when the failure came before the ReDim
                ' that sized myBinFiles.
                If numBranch > UBound(myBinFiles, 2) Then Exit Do
                For i As Integer = 1 To Math.Min(firstHazMod.NumPeriods, UBound(myBinFiles, 1))
                    ' Closing the BinaryReader also closes the FileStream it wraps.
                    If myBinFiles(i, numBranch) IsNot Nothing Then
                        myBinFiles(i, numBranch).Close()
                    End If
                Next
            Loop
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Writes the .res file beside the logic-tree file: product name and version, local time, a
    ''' line naming the tree file, then the collected GMPE range warnings. The file is created anew
    ''' each time.
    ''' </summary>
    Private Sub WriteLTCToResFile(ByVal warnings As ArrayList)
        Dim resFileDescriptor As Integer = FreeFile()
        Dim resFileName As String = Crisis2008.Text.Text.QuitaExtension(Me.FileName) & ".res"
        FileOpen(resFileDescriptor, resFileName, OpenMode.Output, OpenAccess.Write)

        PrintLine(resFileDescriptor, My.Application.Info.ProductName & "  Version " & My.Application.Info.Version.ToString)

        PrintLine(resFileDescriptor, My.Computer.Clock.LocalTime)
        PrintLine(resFileDescriptor, "  ")

        PrintLine(resFileDescriptor, "This is a res file generated by logic-tree combination described in file " & Me.FileName)
        PrintLine(resFileDescriptor, "  ")

        PrintLine(resFileDescriptor, "  ")
        ' Holds the magnitude-distance range warnings gathered from every branch, grouped by model
        ' with a blank line after each group.
        For Each warning As Object In warnings
            PrintLine(resFileDescriptor, warning.ToString)
        Next
        FileClose({resFileDescriptor})
    End Sub

    ''' <summary>
    ''' Reads one site block from an open .gra file: three header lines, then for each period two
    ''' header lines and Na rows. Each row holds an intensity followed by NtF values, and the values
    ''' are stored for period i, intensity point j and time frame k.
    ''' </summary>
    Private Function getHazardResultsFromGra(ByVal ifile As Integer, ByVal Na As Integer, ByVal Nt As Integer, ByVal NtF As Integer, ByVal Neps As Integer) As HazardResults
        Dim values() As String = New String(0) {}
        values(0) = " "
        Dim frec As Double
        Dim inte As Double
        Dim linea As String = ""
        Dim resultado As New HazardResults(0, Na, Nt, NtF, Neps, False)
        ' The three site-header lines are consumed but not interpreted.
        linea = LineInput(ifile)
        linea = LineInput(ifile)
        linea = LineInput(ifile)
        For i As Integer = 1 To Nt
            linea = LineInput(ifile)
            linea = LineInput(ifile)
            For j As Integer = 1 To Na
                Dim curLine As String = LineInput(ifile)
                ' Recogemos los datos.
                Dim items() As String = curLine.Split(values, StringSplitOptions.RemoveEmptyEntries)
                ' Splitting on the single space with empty entries removed tolerates column
                ' padding; items(0) is the intensity and items(1..NtF) are the time-frame values.
                inte = CDbl(items(0))
                For k = 1 To NtF
                    frec = CDbl(items(k))
                    resultado.NONExceedanceProb(0, j, i, k) = frec
                Next
            Next
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Reads one site record for branch JBranch: from each period's reader, NtF × Na singles, time
    ''' frame outer and intensity point inner.
    ''' </summary>
    Private Function getHazardResultsFromBinaryReaders(ByVal JBranch As Integer, ByVal binExisting(,) As System.IO.BinaryReader, ByVal Na As Integer, ByVal Nt As Integer, ByVal NtF As Integer, ByVal Neps As Integer) As HazardResults
        Dim resultado As New HazardResults(0, Na, Nt, NtF, Neps, False)
        Dim x As Single = 0.0
        For k1 = 1 To Nt
            For k2 = 1 To NtF
                For k3 = 1 To Na
                    ' ReadSingle consumes four bytes; reaching the end of a file throws
                    ' EndOfStreamException, which ends the combination through its Catch.
                    resultado.NONExceedanceProb(0, k3, k1, k2) = binExisting(k1, JBranch).ReadSingle
                Next
            Next
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Same layout as getHazardResultsFromBinaryReaders, read through FileGet on VB file numbers
    ''' opened in Binary mode.
    ''' </summary>
    Private Function getHazardResultsFromBin(ByVal JBranch As Integer, ByVal binExisting(,) As Integer, ByVal Na As Integer, ByVal Nt As Integer, ByVal NtF As Integer, ByVal Neps As Integer) As HazardResults
        Dim resultado As New HazardResults(0, Na, Nt, NtF, Neps, False)
        Dim x As Single = 0.0
        For k1 = 1 To Nt
            For k2 = 1 To NtF
                For k3 = 1 To Na
                    ' Because x is a Single, FileGet reads four bytes for each value from the
                    ' current position of that period file.
                    FileGet(binExisting(k1, JBranch), x)
                    resultado.NONExceedanceProb(0, k3, k1, k2) = x
                Next
            Next
        Next
        Return resultado

    End Function

    ''' <summary>
    ''' Counts stored branches; the enumerators use the same count, and it sizes the branch
    ''' dimension of the binary reader arrays.
    ''' </summary>
    Public ReadOnly Property NumBranches() As Integer
        Get
            Return Me.mvarBranches.Count
        End Get
    End Property

    ''' <summary>
    ''' Raised with the data file name just before a branch model starts computing.
    ''' </summary>
    Public Event StartModelExecution(ByVal datFileName As String)
    Public Event ProgressMsg(ByVal message As String)
    ''' <summary>
    ''' Carries percent complete and, when raised from TerminaSitio, minutes elapsed and remaining;
    ''' the combination phase passes 0 for both times.
    ''' </summary>
    Public Event ProgressSites(ByVal prcCompleted As Double, ByVal timeElapsed As Double, ByVal timeremaining As Double)

    ''' <summary>
    ''' Handles each branch model's site-finished report by turning its percentage into whole-tree
    ''' progress. With 4 branches, 1 finished and the current one at 50%, tBranches = 1.5 and
    ''' lBranches = 2.5. After 3 minutes that gives timeBranch = 2, remaining = 5 minutes and
    ''' overall progress 37.5%.
    ''' </summary>
    Public Sub TerminaSitio(ByVal prcCompleted As Double, ByVal timeElapsed As Double, ByVal timeRemaining As Double, ByRef killHMProcess As Boolean)
        Dim tBranches As Double = Me.mvarComputedBranches + prcCompleted / 100
        Dim lBranches As Double = Me.NumBranches - tBranches
        Dim timeBranch As Double = Me.TimeElapsed / tBranches
        Me.mvarTimeRemaining = timeBranch * lBranches
        Dim prcTotal As Double = tBranches / Me.NumBranches * 100

        RaiseEvent ProgressSites(prcTotal, Me.TimeElapsed, Me.TimeRemaining)
        ' The ByRef argument hands the current KillProcess value back to the model that raised the
        ' event.
        killHMProcess = Me.KillProcess
    End Sub

    ''' <summary>
    ''' Stored pair of data file and weight; the constructor requires the data file to exist, and
    ''' the weight can never be negative.
    ''' </summary>
    <Serializable()>
    Private Class LogicTreeBranch
        Private _weigth As Integer
        Private _fileName As String

        Public Sub New(ByVal fileName As String, ByVal newWeigth As Integer)
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("Missing DAT file: " & fileName)
            Me.Weigth = newWeigth
            _fileName = fileName
        End Sub

        Public Property Weigth() As Integer
            Get
                Return _weigth
            End Get
            Set(ByVal value As Integer)
                ' Zero is allowed; a branch with weight 0 gets probability 0 in the enumerator and
                ' adds nothing to the combination.
                If value < 0 Then Throw New ArgumentOutOfRangeException("weigth", value, "Parameter cannot be negative.")
                _weigth = value
            End Set
        End Property

        Public ReadOnly Property FileName() As String
            Get
                Return _fileName
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Read-only snapshot handed out by LogicTreeEnum, with its probability fixed when the
    ''' enumerator was built. Changing weights afterwards needs a new enumerator.
    ''' </summary>
    <Serializable()>
    Public Class LogicTreeElement
        Private _weigth As Integer
        Private _probability As Double
        Private _fileName As String
        ''' <summary>
        ''' VB file number of the branch's open .gra during ComputeCombination; 0 means not open,
        ''' which the cleanup code checks.
        ''' </summary>
        Friend graFileDescriptor As Integer = 0

        Friend Sub New(ByVal fileName As String, ByVal weigth As Integer, ByVal probability As Double)
            _weigth = weigth
            _probability = probability
            _fileName = fileName
        End Sub

        Public ReadOnly Property Weigth() As Integer
            Get
                Return _weigth
            End Get
        End Property

        Public ReadOnly Property Probability() As Double
            Get
                Return _probability
            End Get
        End Property

        Public ReadOnly Property FileName() As String
            Get
                Return _fileName
            End Get
        End Property

        ''' <summary>
        ''' Branch output names replace the data file's extension, so "model.dat" maps to
        ''' "model.gra".
        ''' </summary>
        Public ReadOnly Property GraFileName() As String
            Get
                Return Crisis2008.Text.Text.QuitaExtension(Me.FileName) & ".gra"
            End Get
        End Property

        ''' <summary>
        ''' Default property, so element(i) gives "model.b&lt;i&gt;", the binary result file for
        ''' period i.
        ''' </summary>
        Default Public ReadOnly Property BinFileName(ByVal numPeriod As Integer) As String
            Get
                Return Crisis2008.Text.Text.QuitaExtension(Me.FileName) & ".b" & numPeriod.ToString
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Enumerates LogicTreeElement snapshots built from the branch list when it is constructed.
    ''' Each probability is the branch weight divided by the total, so weights 2, 3 and 5 give 0.2,
    ''' 0.3 and 0.5. Later changes to the tree do not affect an enumerator already created.
    ''' </summary>
    Public Class LogicTreeEnum
        Implements IEnumerator

        Private _treeElements As ArrayList
        Private _position As Integer = -1

        Friend Sub New(ByVal treeElements As IList)
            Dim totalWeigth As Integer = 0
            For Each branch As LogicTree.LogicTreeBranch In treeElements
                totalWeigth += branch.Weigth
            Next
            _treeElements = New ArrayList(treeElements.Count)
            For Each branch As LogicTree.LogicTreeBranch In treeElements
                ' When every weight is 0, the total is 0, so every probability is set to 0 instead
                ' of dividing by zero.
                If totalWeigth = 0 Then
                    _treeElements.Add(New LogicTree.LogicTreeElement(branch.FileName, 0, 0))
                Else
                    _treeElements.Add(New LogicTree.LogicTreeElement(branch.FileName, branch.Weigth, branch.Weigth / totalWeigth))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Valid only after MoveNext has returned True; the element at the current position is
        ''' returned as Object.
        ''' </summary>
        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                Try
                    Return _treeElements(_position)
                Catch ex As IndexOutOfRangeException
                    Throw New InvalidOperationException()
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Each call moves forward one element; Reset returns to before the first element, which
        ''' the combination code relies on to make several passes.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _position += 1
            Return _position < _treeElements.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            _position = -1
        End Sub

        ''' <summary>
        ''' Zero-based direct access to the snapshots, independent of the enumeration position.
        ''' </summary>
        Default Public ReadOnly Property Elemento(ByVal index As Integer) As LogicTree.LogicTreeElement
            Get
                Return CType(_treeElements(index), LogicTree.LogicTreeElement)
            End Get
        End Property
    End Class

End Class
