' Wraps a raw compressed data block in a minimal little-endian TIFF byte stream. Decode writes the
' 8-byte header, the input data right after it, zero padding up to a 4-byte boundary, then one
' directory of fourteen 12-byte entries, and finally two 8-byte resolution values that the XRES
' and YRES entries point to. The working buffer is trimmed to the bytes actually written.
Namespace Imaging
    Public Class CITTFaxDecoder
        Private LITTLE_ENDIAN As Byte() = {&H49, &H49}
        Private BIG_ENDIAN As Byte() = {&H4D, &H4D}
        Private TIFF_ID As Byte() = {&H2A, 0}
        Private DICT_COUNT As Byte() = {14, 0}
        Private DICT_COLS As Byte() = {0, 1, 3, 0, 1, 0, 0, 0}
        Private DICT_ROWS As Byte() = {1, 1, 3, 0, 1, 0, 0, 0}
        Private DICT_RPS As Byte() = {22, 1, 3, 0, 1, 0, 0, 0}
        Private DICT_SSA As Byte() = {23, 1, 4, 0, 1, 0, 0, 0}
        Private DICT_XRES As Byte() = {26, 1, 5, 0, 1, 0, 0, 0}
        Private DICT_YRES As Byte() = {27, 1, 5, 0, 1, 0, 0, 0}
        Private DICT_BITSPS As Byte() = {2, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0}
        Private DICT_COMP As Byte() = {3, 1, 3, 0, 1, 0, 0, 0, 4, 0, 0, 0}
        Private DICT_PMI As Byte() = {6, 1, 3, 0, 1, 0, 0, 0, 0, 0, 0, 0}
        Private DICT_SO As Byte() = {17, 1, 4, 0, 1, 0, 0, 0, 8, 0, 0, 0}
        Private DICT_ORI As Byte() = {18, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0}
        Private DICT_SPP As Byte() = {21, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0}
        Private DICT_PC As Byte() = {28, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0}
        Private DICT_RU As Byte() = {40, 1, 3, 0, 1, 0, 0, 0, 2, 0, 0, 0}
        Private DICT_END As Byte() = {0, 0, 0, 0}
        Private DICT_RES300DPI As Byte() = {0, 0, 128, 37, 0, 0, 32, 0}

        Public Function Decode(ByVal dataIn As Byte(), ByVal w As Integer, ByVal h As Integer) As Byte()
            ' Header, padding, directory and resolution values take about 200 bytes in all, so
            ' 10000 spare bytes are ample.
            Dim dataOut(dataIn.Length + 10000) As Byte
            Dim ind As Int64 = 0
            ' BitConverter writes integers below in host byte order, which matches this marker on
            ' little-endian machines.
            Array.Copy(LITTLE_ENDIAN, 0, dataOut, ind, 2)
            ind += 2
            Array.Copy(TIFF_ID, 0, dataOut, ind, 2)
            ind += 2

            'Image array
            Dim ifdOffset As Int64 = ind + dataIn.Length + 4
            ' The directory offset is header plus data rounded up to a multiple of 4; e.g. 101
            ' input bytes give 4+101+4=109, rounded to 112, leaving 3 zero bytes of padding after
            ' the data.
            While ifdOffset Mod 4 <> 0
                ifdOffset += 1
            End While
            Array.Copy(BitConverter.GetBytes(ifdOffset), 0, dataOut, ind, 4)
            ind += 4
            ' The input is copied unchanged directly after the 8-byte header.
            Array.Copy(dataIn, 0, dataOut, ind, dataIn.Length)
            ind += dataIn.Length
            'Padding
            While Not ind = ifdOffset
                dataOut(ind) = 0
                ind += 1
            End While


            Array.Copy(DICT_COUNT, 0, dataOut, ind, 2)
            ind += 2
            Array.Copy(DICT_COLS, 0, dataOut, ind, 8)
            ind += 8
            ' The COLS and ROWS arrays hold only the entry header, so w and h are written as their
            ' four-byte values.
            Array.Copy(BitConverter.GetBytes(w), 0, dataOut, ind, 4)
            ind += 4
            Array.Copy(DICT_ROWS, 0, dataOut, ind, 8)
            ind += 8
            Array.Copy(BitConverter.GetBytes(h), 0, dataOut, ind, 4)
            ind += 4
            Array.Copy(DICT_BITSPS, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_COMP, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_PMI, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_SO, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_ORI, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_SPP, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_RPS, 0, dataOut, ind, 8)
            ind += 8
            ' The RPS entry takes h again, and the SSA entry below takes the input length.
            Array.Copy(BitConverter.GetBytes(h), 0, dataOut, ind, 4)
            ind += 4
            Array.Copy(DICT_SSA, 0, dataOut, ind, 8)
            ind += 8
            Array.Copy(BitConverter.GetBytes(dataIn.Length), 0, dataOut, ind, 4)
            ind += 4
            Array.Copy(DICT_XRES, 0, dataOut, ind, 8)
            ind += 8

            ' The XRES and YRES values are offsets that are not known until the directory ends, so
            ' their slots are reserved and filled in later.
            Dim xResOffsetSlot As Int64 = ind
            ind += 4

            Array.Copy(DICT_YRES, 0, dataOut, ind, 8)
            ind += 8
            Dim yResOffsetSlot As Int64 = ind
            ind += 4

            Array.Copy(DICT_PC, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_RU, 0, dataOut, ind, 12)
            ind += 12
            Array.Copy(DICT_END, 0, dataOut, ind, 4)
            ind += 4
            ' Back-patches the X slot with the current position, where the first resolution value
            ' goes; e.g. with ifdOffset 112 the directory ends at 112+2+14*12+4=286, so X gets 286
            ' and Y gets 294.
            Array.Copy(BitConverter.GetBytes(ind), 0, dataOut, xResOffsetSlot, 4)

            Array.Copy(DICT_RES300DPI, 0, dataOut, ind, 8)
            ind += 8
            Array.Copy(BitConverter.GetBytes(ind), 0, dataOut, yResOffsetSlot, 4)

            Array.Copy(DICT_RES300DPI, 0, dataOut, ind, 8)
            ind += 8

            ' An upper bound of ind-1 gives exactly ind bytes, dropping the unused spare space.
            Dim dataOutT(ind - 1) As Byte
            Array.Copy(dataOut, 0, dataOutT, 0, ind)
            Return dataOutT
        End Function
    End Class
End Namespace
