''' <summary>
''' Holds one label at a time in mLabelInfo. Callers run InitLabel, then AddBlockToLabel for each
''' block, then ParseLabel.
''' </summary>
Public Class ReaderData

    Public mLabelInfo As LabelInfo


    ''' <summary>
    ''' Replaces any earlier label with a fresh LabelInfo and discards the blocks already added, so
    ''' it must run before the first AddBlockToLabel.
    ''' </summary>
    Public Sub InitLabel(ByVal label As Integer, ByVal bytes As Integer, ByVal blocks As Byte, ByVal checksum As Boolean, ByVal temperatureScale As String)
        mLabelInfo = New LabelInfo(bytes, blocks, checksum, temperatureScale)
    End Sub

    ''' <summary>
    ''' Returns only whether the stored block passes its reader checksum. A False result still keeps
    ''' the block, so the same id can be added again to overwrite it.
    ''' </summary>
    Public Function AddBlockToLabel(ByVal block As Byte, ByVal labelChecksum As Byte, ByVal readerChecksum As Byte, ByVal data As Integer()) As Boolean
        Return mLabelInfo.AddBlock(block, labelChecksum, readerChecksum, data)
    End Function

    Public Function ParseLabel(ByVal bIncludePQI As Boolean) As Boolean
        ' ParseHeader assigns mHeader before initializing it, and And evaluates both sides, so
        ' IsHeaderValid is called on a real object even when bOK is False.
        Dim bOK As Boolean = mLabelInfo.ParseHeader()

        If (bOK And mLabelInfo.mHeader.IsHeaderValid()) Then
            bOK = mLabelInfo.ParseData(bIncludePQI)
        Else
            Return False
        End If

        Return bOK
    End Function


    ''' <summary>
    ''' Stores one label's raw blocks by block id, maps data addresses onto them, and builds the
    ''' parsed header and data from them.
    ''' </summary>
    Public Class LabelInfo
        Private mNumBytes As Integer
        Public mNumBlocks As Byte
        Public mChecksumEnabled As Boolean

        Private mRawData As RawBlock()

        Public mHeader As TagHeader
        Public mData As TagData
        Private mTemperatureScale As String

        Public mReaderChecksumInvalid As Boolean

        Public Sub New(ByVal bytes As Integer, ByVal blocks As Byte, ByVal checksum As Boolean, ByVal temperatureScale As String)
            mNumBytes = bytes
            mNumBlocks = blocks
            mChecksumEnabled = checksum
            mTemperatureScale = temperatureScale

            ' ReDim takes an upper bound, so the array has mNumBlocks + 1 slots, ids 0 to
            ' mNumBlocks; an id past that makes AddBlock throw.
            ReDim mRawData(mNumBlocks)
        End Sub

        Public Function AddBlock(ByVal id As Byte, ByVal labelChecksum As Byte, ByVal readerChecksum As Byte, ByVal data As Integer()) As Boolean

            If (Not mRawData(id) Is Nothing) Then
                mRawData(id) = Nothing
            End If

            mRawData(id) = New RawBlock(id, labelChecksum, readerChecksum, data)
            ' Only the reader checksum is tested here. Label checksums are tested later, in
            ' ValidateChecksums.
            Return mRawData(id).ValidateReaderChecksum()
        End Function

        Public Function GetBlock(ByVal id As Byte) As Integer()
            Return mRawData(id).GetData
        End Function

        ''' <summary>
        ''' Every id from 0 to mNumBlocks - 1 must hold a block before this runs. Both counts start
        ''' at zero. Label checksums count only when mChecksumEnabled, reader checksums always
        ''' count, and each failure is logged through Globals.msgLog with its block index.
        ''' </summary>
        Public Sub ValidateChecksums(ByRef labelErrorCount As Integer, ByRef readerErrorCount As Integer)
            Dim msgString As String

            labelErrorCount = 0
            readerErrorCount = 0

            For i As Integer = 0 To (mNumBlocks - 1)
                If (mChecksumEnabled) Then
                    If Not mRawData(i).ValidateLabelChecksum Then
                        msgString = String.Format("Label Checksum Error: block({0})", i)
                        Globals.msgLog(msgString)
                        labelErrorCount += 1
                    End If
                End If

                If (Not mRawData(i).ValidateReaderChecksum) Then
                    msgString = String.Format("Reader Checksum Error: block({0})", i)
                    Globals.msgLog(msgString)
                    readerErrorCount += 1
                End If
            Next
        End Sub

        Public Function ParseHeader() As Boolean
            mHeader = New TagHeader
            Return mHeader.Initialize(mChecksumEnabled, 4096, mRawData, mTemperatureScale, mReaderChecksumInvalid)
        End Function

        Public Function ParseData(ByVal bIncludePQI As Boolean) As Boolean
            mData = New TagData
            ' Passes this LabelInfo and mHeader, so ParseHeader must run first or mHeader is
            ' Nothing.
            Return mData.Initialize(mChecksumEnabled, mNumBytes, Me, mHeader, mTemperatureScale, bIncludePQI)
        End Function

        Public Function GetByte(ByVal address As Integer) As Byte
            ' Addresses count data bytes only, 62 per block; for example, address 130 gives block
            ' 2, byte 6.
            Dim blockNumber As Integer = address \ PC_Consts.BlockSizeConst
            Dim bNumber As Integer = address Mod PC_Consts.BlockSizeConst

            Try
                If (Not mRawData(blockNumber) Is Nothing) Then
                    Return mRawData(blockNumber).GetByte(bNumber)
                End If
            Catch ex As Exception
            End Try

            ' Returns 255 when the block was never added, the address lies past the array, or the
            ' stored value does not fit a Byte. The exception is swallowed.
            Return 255
        End Function

        Public Sub GetRawData(ByRef buffer As Byte())
            Dim i As Integer
            Dim blockSize As Integer
            Dim bufferIndex As Integer


            ' With checksums, each block takes 64 bytes: its data plus the id and label checksum
            ' that CopyDataWithChecksum appends. Otherwise each block takes 62.
            If (mChecksumEnabled) Then
                blockSize = PC_Consts.RawBlockSizeConst
            Else
                blockSize = PC_Consts.BlockSizeConst
            End If

            ReDim buffer(mNumBlocks * blockSize - 1)

            bufferIndex = 0

            For i = 0 To (mNumBlocks - 1)
                ' bufferIndex is ByRef, so each block lands right after the previous one. A False
                ' return leaves partial output in place and the loop continues.
                If Not mRawData(i).CopyDataWithChecksum(bufferIndex, buffer, mChecksumEnabled) Then
                    blockSize = blockSize
                End If
            Next
        End Sub

        Public Function GetHardData() As TagData.HardData
            Return mData.GetHardData()
        End Function

        Public Function GetTemperatureScale() As String
            Return mTemperatureScale
        End Function

        Public Function GetNumberOfDataPointBytes() As Integer
            Dim checksumBytes As Integer
            ' With checksums, two bytes per whole 64-byte block are removed: 320 bytes gives 5
            ' blocks and 310 bytes, while 96 bytes gives 1 block and 94 bytes.
            Dim NumOfBytes As Integer = mHeader.GetNextAddress - mHeader.GetHeaderSize

            If (mChecksumEnabled) Then
                checksumBytes = NumOfBytes \ PC_Consts.RawBlockSizeConst
                If (checksumBytes > 0) Then
                    NumOfBytes = NumOfBytes - (checksumBytes * 2)
                End If
            End If

            Return NumOfBytes
        End Function

        Public Function GetNumberOfDataPoints() As Integer
            Dim blockCount As Integer
            Dim NumOfBytes As Integer

            If (mChecksumEnabled) Then
                Dim nextAddress As Integer = mHeader.GetNextAddress 'getNEXT is ONE past end, or e1 eeprom size, take the min of nextAddress or eePromSize
                If (nextAddress <> mHeader.GetSizeOfEEProm()) Then
                    nextAddress = nextAddress + 2 'if next address is !=eepromSize, then we probably stuck our datafingerprint out to e1FF, increase nextAddress by 2 do gives us area to stick our code back in, but since we haven't, moving the data adds 2
                End If
                Dim NumOfDataBytes As Integer = nextAddress - mHeader.GetHeaderSize
                NumOfBytes = NumOfDataBytes
                ' This uses integer division, like GetNumberOfDataPointBytes. For example,
                ' header 128 and next address 446 give 448, then 320 bytes, 5 blocks, 310 bytes
                ' and 155 two-byte points.
                blockCount = NumOfBytes \ PC_Consts.RawBlockSizeConst
                If (blockCount > 0) Then
                    NumOfBytes = NumOfBytes - (blockCount * 2)
                End If
                Return NumOfBytes \ 2
            Else
                NumOfBytes = mHeader.GetNextAddress - mHeader.GetHeaderSize
                ' Each point is two bytes, and a trailing odd byte is no point: 131 bytes gives 65.
                Return NumOfBytes \ 2
            End If
        End Function

        Public Function GetFirstDataPointIndex() As Integer
            Dim startAddress As Integer

            If (mChecksumEnabled) Then
                ' With checksums, the first point starts four bytes before the end of the header.
                startAddress = mHeader.GetHeaderSize - 4
            Else
                startAddress = mHeader.GetHeaderSize
            End If

            Return startAddress
        End Function

    End Class

    ''' <summary>
    ''' Keeps one block as received, with its id and both checksums. Both checksums are tested by
    ''' the same sum rule.
    ''' </summary>
    Public Class RawBlock
        Private mBlockID As Byte
        Private mLabelCheckSum As Byte
        Private mReaderCheckSum As Byte
        Private mData As Integer()

        Public Sub New(ByVal id As Byte, ByVal labelChecksum As Byte, ByVal readerChecksum As Byte, ByRef data As Integer())
            mBlockID = id
            mLabelCheckSum = labelChecksum
            mReaderCheckSum = readerChecksum

            ' Copies element by element, so later changes to the caller's array do not reach the
            ' stored block.
            ReDim mData(data.Length - 1)
            For i As Integer = 0 To data.Length - 1
                mData(i) = data(i)
            Next
        End Sub

        Public Function ValidateLabelChecksum() As Boolean
            ' Takes the complement mod 256, so the label checksum must equal the low byte of id
            ' plus data. For example, id 1 with data summing to 300 gives 301, whose low byte is
            ' 45; a label checksum of 45 becomes 211, and 211 + 301 = 512 passes.
            Dim sum As Integer = (256 - mLabelCheckSum) And 255

            Return ValidateChecksum(CByte(sum))
        End Function

        Public Function ValidateReaderChecksum() As Boolean
            Return ValidateChecksum(mReaderCheckSum)
        End Function

        ''' <summary>
        ''' A block passes when checksum + id + all data values is a multiple of 256. The reader
        ''' checksum must therefore be 211 in the example above.
        ''' </summary>
        Private Function ValidateChecksum(ByVal checksum As Byte) As Boolean
            Dim sum As Integer

            sum = checksum
            sum += mBlockID

            For i As Integer = 0 To mData.Length - 1
                sum = sum + mData(i)
            Next

            sum = sum And 255
            If (sum = 0) Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function GetBlockSize() As Integer
            Return mData.Length
        End Function

        Public Function GetByte(ByVal i As Integer) As Byte
            Return CByte(mData(i))
        End Function

        ''' <summary>
        ''' Writes the data and then, when checksumEnabled, the id and the raw label checksum,
        ''' advancing bufferIndex. False means the buffer ran out or a value did not fit a Byte.
        ''' </summary>
        Public Function CopyDataWithChecksum(ByRef bufferIndex As Integer, ByRef buffer As Byte(), ByVal checksumEnabled As Boolean) As Boolean

            Try
                For i As Integer = 0 To (mData.Length - 1)
                    buffer(bufferIndex) = CByte(mData(i))
                    bufferIndex += +1
                Next
            Catch ex As Exception
                Return False
            End Try

            If (checksumEnabled) Then
                Try
                    buffer(bufferIndex) = mBlockID
                    bufferIndex += +1
                    buffer(bufferIndex) = mLabelCheckSum
                    bufferIndex += +1
                Catch ex As Exception
                    Return False
                End Try
            End If

            Return True
        End Function

        Public Function CopyDataWithoutChecksum(ByRef bufferIndex As Integer, ByRef buffer As Byte(), ByVal checksumEnabled As Boolean) As Boolean
            Dim i As Integer
            Dim dataStart As Integer

            ' With checksums, block 0 skips its first two values; other blocks are copied whole.
            ' Stops with False once the buffer is full.
            If (checksumEnabled And (mBlockID = 0)) Then
                dataStart = 2
            Else
                dataStart = 0
            End If

            For i = dataStart To (mData.Length - 1)
                Try
                    If (bufferIndex < buffer.Length) Then
                        buffer(bufferIndex) = CByte(mData(i))
                        bufferIndex = bufferIndex + 1
                    Else
                        Return False
                    End If
                Catch ex As Exception
                    Return False
                End Try
            Next

            Return True
        End Function

        Public Function GetData() As Integer()
            ' Returns the stored array itself, so changes made by the caller alter the block and
            ' its checksum results.
            Return mData
        End Function

    End Class

End Class

Public Class RecvInfoClass
    Public RecvDestination As String
    Public RecvDateTime As DateTime
    Public RecvTimeZone As TimeZoneInfo
End Class

Public Class LabelsRecvClass
    Public SerialNumber As String
    Public RecvInfo As RecvInfoClass 'description and results
End Class
