' Declares gdi32.dll entry points and the matching enums and header structure for off-screen
' drawing. A caller creates a memory DC with CreateCompatibleDC and a bitmap with
' CreateCompatibleBitmap, then selects the bitmap into the DC with SelectObject. It draws raw
' pixels with SetDIBitsToDevice or StretchDIBits, or copies between DCs with BitBlt. Cleanup order
' matters: an object still selected into a DC cannot be deleted. The handle that SelectObject
' returned should be selected back before DeleteObject and DeleteDC are called.
Imports System.Runtime.InteropServices

Public Module Gdi32

    ''' <summary>
    ''' DeleteDC is used to delete just the deviceContext (DC), not the associated bitmap (or 'pen' or 'brush' shapes attached to the device context).
    ''' This is equivalent to the C# code DeleteDC(dc);
    ''' </summary>
    ''' <param name="hdc">The hdc.</param>
    <DllImport("gdi32.dll")> _
    Public Function DeleteDC(ByVal hdc As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Frees a GDI object such as the bitmap from CreateCompatibleBitmap, and returns False if the
    ''' handle is invalid or still selected into a DC.
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Public Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Returns the handle that was previously selected, which the caller keeps so it can restore it
    ''' before freeing its own object.
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Public Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function


    ''' <summary>
    ''' CreateCompatibleDC
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Public Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' CreateCompatibleBitmap
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Public Function CreateCompatibleBitmap(ByVal hdc As IntPtr, ByVal width As Integer, ByVal height As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Copies a block the size of the destination rectangle without scaling; with SRCCOPY, source
    ''' pixels replace destination pixels.
    ''' </summary>
    <DllImport("gdi32.dll")>
    Public Function BitBlt(ByVal destDc As IntPtr, ByVal destX As Integer, ByVal destY As Integer, ByVal destWidth As Integer, ByVal destHeight As Integer, ByVal hdcSrc As IntPtr, ByVal srcX As Integer, ByVal srcY As Integer, ByVal rop As Rops) As Boolean
    End Function

    ''' <summary>
    ''' Draws DIB pixels at 1:1 scale, and only the band of scan lines given by startScan and
    ''' scanLines. It returns the number of lines set, or 0 on failure.
    ''' </summary>
    <DllImport("gdi32.dll")>
    Public Function SetDIBitsToDevice(ByVal destDc As IntPtr, ByVal destX As Integer, ByVal destY As Integer, ByVal dibWidth As Integer, ByVal dibHeight As Integer, ByVal dibX As Integer, ByVal dibY As Integer, ByVal startScan As UInteger, ByVal scanLines As UInteger, ByVal bits As IntPtr, ByRef bmi As BITMAPINFOHEADER, ByVal colorUse As DIBColorUses) As Integer
    End Function


    ''' <summary>
    ''' Scales the source rectangle of the DIB onto the destination rectangle and returns the number
    ''' of scan lines copied, or 0 on failure. bmi is ByRef so only a pointer to the header is
    ''' marshalled.
    ''' </summary>
    <DllImport("gdi32.dll")>
    Public Function StretchDIBits(ByVal destDc As IntPtr, ByVal destX As Integer, ByVal destY As Integer, ByVal destWidth As Integer, ByVal destHeight As Integer, ByVal srcX As Integer, ByVal srcY As Integer, ByVal srcWidth As Integer, ByVal srcHeight As Integer, ByVal bits As IntPtr, ByRef bmi As BITMAPINFOHEADER, ByVal colorUse As DIBColorUses, ByVal rop As Rops) As Integer
    End Function

    Public Enum DIBColorUses As UInteger
        DIB_RGB_COLORS = 0
        DIB_PAL_COLORS = 1
    End Enum

    Public Enum Rops As Integer

        SRCCOPY = &HCC0020
    End Enum

    Private Const DIB_RGB_COLORS As Integer = 0

    Public Enum BitmapCompressions As Integer
        ' ReSharper disable InconsistentNaming
        BI_RGB = 0
        BI_RLE8 = 1
        BI_RLE4 = 2
        BI_BITFIELDS = 3
        BI_JPEG = 4
        BI_PNG = 5
        ' ReSharper restore InconsistentNaming
    End Enum

    ''' <summary>
    ''' Fields follow the Win32 header in order and width, 40 bytes in all, and biSize must be set
    ''' to that size. A positive biHeight means bottom-up rows and a negative one means top-down
    ''' rows. For example, a 100 by 50 top-down 32-bit image uses biWidth 100, biHeight -50,
    ''' biPlanes 1, biBitCount 32 and BI_RGB.
    ''' </summary>
    Public Structure BITMAPINFOHEADER
        Public biSize As Int32
        Public biWidth As Int32
        Public biHeight As Int32
        Public biPlanes As Int16
        Public biBitCount As Int16
        Public biCompression As BitmapCompressions
        Public biSizeImage As Int32
        Public biXPelsperMeter As Int32
        Public biYPelsPerMeter As Int32
        Public biClrUsed As Int32
        Public biClrImportant As Int32
    End Structure

End Module
