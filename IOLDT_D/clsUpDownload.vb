Imports IOLDT_CI
Imports IOLDT_DC

'---------------------------------------------------------------------------------------------------------------
' Parameter-Übertragung eines Geräts: alle lesbaren Parameter lesen, geänderte schreiben und zurücklesen.
' Die Anfragen gehen über DCI und werden nacheinander abgewartet.
'---------------------------------------------------------------------------------------------------------------
Public Class clsUpDownload
    ''' <summary>
    ''' Upload returns NoErr, NoConnectedDevice or BlockParReadFailed. WriteChanged may also return
    ''' NoChangedValue or PartlyWriteCheckFailed.
    ''' </summary>
    Public Enum eErr
        NoErr = 0
        NoConnectedDevice = 1
        NoChangedValue = 2
        PartlyWriteCheckFailed = 3
        BlockParWriteFailed = 4
        BlockParReadFailed = 5
        VendorNameFailed = 6
    End Enum

    ''' <summary>How long one request is awaited (ms).</summary>
    Public Shared Timeout As Integer = 3000

    ''' <summary>
    ''' May be Nothing; Connected then reports False, so Upload and WriteChanged return before any
    ''' request is sent.
    ''' </summary>
    Private ReadOnly DCI As Device_Comm_Interface

    Public Sub New(ByVal DCI As Device_Comm_Interface)
        Me.DCI = DCI
    End Sub

    Public ReadOnly Property Connected() As Boolean
        Get
            ' AndAlso keeps IOL_GetCommState from being called on Nothing.
            Return Not IsNothing(DCI) AndAlso DCI.IOL_GetCommState() = CI.eDeviceConnected.Connected
        End Get
    End Property

    ''' <summary>Reads index/subindex; the IO-Link error code is 0 on success, &amp;HFFFF when the master gives no answer.</summary>
    Public Function Read(ByVal Index As Integer, ByVal Subindex As Integer, ByRef Data() As Byte) As UShort
        ' The event blocks the calling thread until the CI callback sets it, turning the
        ' callback-based request into a blocking call.
        Dim Done As New Threading.ManualResetEvent(False)
        Dim Result() As Byte = Nothing
        Dim Code As UShort = &HFFFFUS
        DCI.IOL_ReadReq(Index, Subindex, Sub(p As UInt32, i As Integer, s As Integer, ByRef d() As Byte, ByRef ec As UShort, ByRef e As CI.eError)
                                             Result = d
                                             ' A communication error is reported as &HFFFF, the
                                             ' same code as a missing answer, so callers only tell
                                             ' 0 from non-zero.
                                             Code = If(e = CI.eError.NoError, ec, &HFFFFUS)
                                             Done.Set()
                                         End Sub)
        ' The wait ends after Timeout ms even without an answer; Code then keeps &HFFFF and Data
        ' stays Nothing.
        Done.WaitOne(Timeout)
        Data = Result
        Return Code
    End Function

    Public Function Write(ByVal Index As Integer, ByVal Subindex As Integer, ByVal Data() As Byte) As UShort
        Dim Done As New Threading.ManualResetEvent(False)
        Dim Code As UShort = &HFFFFUS
        DCI.IOL_WriteReq(Index, Subindex, Data, Sub(p As UInt32, i As Integer, s As Integer, ByRef ec As UShort, ByRef e As CI.eError)
                                                    ' Same mapping as in Read: only an error-free
                                                    ' callback passes on the device's code.
                                                    Code = If(e = CI.eError.NoError, ec, &HFFFFUS)
                                                    Done.Set()
                                                End Sub)
        Done.WaitOne(Timeout)
        Return Code
    End Function

    ''' <summary>
    ''' Reads every variable that is not write-only into its instance.
    ''' </summary>
    Public Function Upload(ByVal Instances As IEnumerable(Of clsInstance)) As eErr
        If Not Connected Then Return eErr.NoConnectedDevice
        Dim Result As eErr = eErr.NoErr
        For Each Inst In Instances
            ' Write-only variables are skipped, so they keep their previous state.
            If Inst.varType.accessRights = clsIODD.eAccessRights.wo Then Continue For
            Dim Data() As Byte = Nothing
            Dim Code As UShort = Read(Inst.varType.index, 0, Data)
            ' OrElse means a failed read is never decoded. A decode failure after a successful
            ' read records Err 0 with read_error state. The loop continues, so one failure does
            ' not stop the remaining reads.
            If Code <> 0 OrElse Inst.Value.PutInstanceBytes(Data) <> Datatype_Interface.eDataReadError.NoErr Then
                Inst.Value.PutInstanceReadError(Code)
                Result = eErr.BlockParReadFailed
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Writes the changed values (by subindex where the record allows it, else whole) and reads each
    ''' written variable back; a value that the device refused or reads back otherwise fails the check.
    ''' </summary>
    Public Function WriteChanged(ByVal Instances As IEnumerable(Of clsInstance)) As eErr
        If Not Connected Then Return eErr.NoConnectedDevice
        ' The list is taken once up front, so state changes made while writing do not alter which
        ' instances are processed.
        Dim Changed = Instances.Where(Function(i) i.Value.Changed).ToList
        If Changed.Count = 0 Then Return eErr.NoChangedValue
        Dim Result As eErr = eErr.NoErr
        For Each Inst In Changed
            Dim V As clsInstanceValue = Inst.Value
            ' Simple types, and records without subindex access, go out as one write to subindex
            ' 0; other records go out one changed element at a time.
            Dim Whole As Boolean = Inst.varType.Datatype.ComplexDataTypeT = clsDeviceType.eComplexDataType.SimpleDatatype Or Not Inst.varType.Datatype.subindexAccessSupported
            Dim Written As Byte()
            If Whole Then
                Written = V.GetInstanceBytes()
                V.PutState(Write(Inst.varType.index, 0, Written))
            Else
                For Each ri In Inst.varType.Datatype.RecordItem
                    Dim Item As clsInstanceItemValue = V.InstanceItemValue(ri.subindex)
                    ' Only elements marked changed are sent, and each gets its own result state;
                    ' unchanged elements keep theirs.
                    If Item.State = e_VariableState.changed Then Item.PutState(Write(Inst.varType.index, ri.subindex, Item.GetBytes()))
                Next
                ' Built after the element writes from the local values, so the read-back is
                ' compared against the whole record as held locally.
                Written = V.GetInstanceBytes()
            End If
            ' Scans subindexes 0 to 255 for any element left in write_error by the writes above.
            Dim Failed As Boolean = Enumerable.Range(0, 256).Any(Function(s) Not IsNothing(V.InstanceItemValue(s)) AndAlso V.InstanceItemValue(s).State = e_VariableState.write_error)
            Dim Back() As Byte = Nothing
            If Inst.varType.accessRights <> clsIODD.eAccessRights.wo AndAlso Read(Inst.varType.index, 0, Back) = 0 Then
                ' The read-back overwrites local values, marking them synchronized, only when
                ' every write succeeded; otherwise the write_error states stay visible.
                If Not Failed Then V.PutInstanceBytes(Back)
                ' A successful write that reads back different bytes still fails the check, e.g.
                ' when the device clamps or rejects a value silently.
                If Not Back.SequenceEqual(Written) Then Failed = True
            End If
            ' One failed instance sets the result, but the loop continues with the remaining
            ' instances.
            If Failed Then Result = eErr.PartlyWriteCheckFailed
        Next
        Return Result
    End Function
End Class
