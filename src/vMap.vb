Module vMap
    'Universal Memory Location to Read and Write Values [1 pointer -- for all]
    Dim Ptr1 As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(16)

    'Mbus exg converter ------------------------------------------------------------------------

    Public Sub Int32_to_Mbus_four_Byte(ByVal Int32_val As Int32, ByRef Byte1 As Byte, ByRef Byte2 As Byte, ByRef Byte3 As Byte, ByRef Byte4 As Byte)
        Dim ArrInt(2) As Integer                                            'Integer Array to Read and Write Values with ptr
        Dim Arr_byte(8) As [Byte]                                           'Byte    Array to Read and Write Values with ptr

        ArrInt(0) = Int32_val                                               'Copy  Int32 Value to Int Array
        Runtime.InteropServices.Marshal.Copy(ArrInt, 0, Ptr1, 1)            'Write Values to Universal Memory Location with ptr
        Runtime.InteropServices.Marshal.Copy(Ptr1, Arr_byte, 0, 4)          'Read  Values from Universal Memory Location with ptr
        ' The byte order follows the machine's memory order; on a little-endian machine
        ' Arr_byte(0) is the lowest byte. For 0x12345678 the memory holds 78 56 34 12, giving
        ' Byte1=&H56, Byte2=&H78, Byte3=&H12 and Byte4=&H34. So Byte1:Byte2 is the low 16-bit word
        ' (high byte first) and Byte3:Byte4 is the high word.
        Byte1 = Arr_byte(1)                                                 'Most significant byte ... Second byte
        Byte2 = Arr_byte(0)                                                 'Most significant byte ... First byte
        Byte3 = Arr_byte(3)                                                 'Most significant byte ... Fourth byte
        Byte4 = Arr_byte(2)                                                 'Most significant byte ... Third byte
    End Sub

    Public Sub Mbus_four_Byte_to_Int32(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte, ByRef Int32_val As Int32)
        Dim ArrInt(2) As Integer                                            'Integer Array to Read and Write Values with ptr
        Dim Arr_byte(8) As [Byte]                                           'Byte    Array to Read and Write Values with ptr

        ' This is the exact inverse of Int32_to_Mbus_four_Byte. Byte1..Byte4 = &H56,&H78,&H12,&H34
        ' rebuild 0x12345678, so the low register pair must be passed first.
        Arr_byte(0) = Byte2                                                 'Copy Most significant byte ... First byte
        Arr_byte(1) = Byte1                                                 'Copy Most significant byte ... Second byte
        Arr_byte(2) = Byte4                                                 'Copy Most significant byte ... Third byte
        Arr_byte(3) = Byte3                                                 'Copy Most significant byte ... Fourth byte
        Runtime.InteropServices.Marshal.Copy(Arr_byte, 0, Ptr1, 4)          'Write Values to Universal Memory Location with ptr
        Runtime.InteropServices.Marshal.Copy(Ptr1, ArrInt, 0, 1)            'Read  Values from Universal Memory Location with ptr
        Int32_val = ArrInt(0)                                               'Copy  Int Value to Int32 Value
    End Sub

    ''' <summary>
    ''' The result is True only when the value is not NaN and both copies succeed.
    ''' </summary>
    Public Function Single_to_Mbus_four_Byte(ByVal Single_val As Single, ByRef Byte1 As Byte, ByRef Byte2 As Byte, ByRef Byte3 As Byte, ByRef Byte4 As Byte) As Boolean
        Dim ArrSingle(2) As Single                                          'Float Array to Read and Write Values with ptr
        Dim Arr_byte(8) As [Byte]                                           'Byte  Array to Read and Write Values with ptr
        Single_to_Mbus_four_Byte = True

        ' NaN is refused, but positive and negative infinity pass through and are encoded.
        If Single.IsNaN(Single_val) = True Then                             'Check if Value is Not a Number
            Single_to_Mbus_four_Byte = False                                'Set Return Value if Value is Not a Number
        Else
            ArrSingle(0) = Single_val                                       'Copy Single Value to Single Array
        End If

        If Single_to_Mbus_four_Byte = True Then
            Try
                Runtime.InteropServices.Marshal.Copy(ArrSingle, 0, Ptr1, 1) 'Write Values to Universal Memory Location with ptr
                Runtime.InteropServices.Marshal.Copy(Ptr1, Arr_byte, 0, 4)  'Read  Values from Universal Memory Location with ptr
            Catch ex As Exception
                Single_to_Mbus_four_Byte = False                            'Set Return Value if Copy Error
            End Try
        End If
        ' When the result is False, Byte1..Byte4 are left as the caller had them.
        If Single_to_Mbus_four_Byte = True Then
            ' This uses the same word order as the Int32 case. For 1.0 (bit pattern 0x3F800000) it
            ' gives Byte1=&H00, Byte2=&H00, Byte3=&H3F and Byte4=&H80.
            Byte1 = Arr_byte(1)                                             'Most significant byte ... Second byte
            Byte2 = Arr_byte(0)                                             'Most significant byte ... First byte
            Byte3 = Arr_byte(3)                                             'Most significant byte ... Fourth byte
            Byte4 = Arr_byte(2)                                             'Most significant byte ... Third byte
        End If
    End Function

    ''' <summary>
    ''' The result is True only when both copies succeed and the bytes do not decode to NaN.
    ''' </summary>
    Public Function Mbus_four_Byte_to_Single(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByVal Byte3 As Byte, ByVal Byte4 As Byte, ByRef Single_val As Single) As Boolean
        Dim ArrSingle(2) As Single                                          'Float Array to Read and Write Values with ptr
        Dim Arr_byte(8) As [Byte]                                           'Byte  Array to Read and Write Values with ptr
        Mbus_four_Byte_to_Single = True

        ' This is the inverse of Single_to_Mbus_four_Byte: &H00,&H00,&H3F,&H80 gives 1.0.
        Arr_byte(0) = Byte2                                                 'Copy Most significant byte ... First byte
        Arr_byte(1) = Byte1                                                 'Copy Most significant byte ... Second byte
        Arr_byte(2) = Byte4                                                 'Copy Most significant byte ... Third byte
        Arr_byte(3) = Byte3                                                 'Copy Most significant byte ... Fourth byte
        Try
            Runtime.InteropServices.Marshal.Copy(Arr_byte, 0, Ptr1, 4)      'Write Values to Universal Memory Location with ptr
            Runtime.InteropServices.Marshal.Copy(Ptr1, ArrSingle, 0, 1)     'Read  Values from Universal Memory Location with ptr
        Catch ex As Exception
            Mbus_four_Byte_to_Single = False                                'Set Return Value if Copy Error
        End Try

        ' A bit pattern that decodes to NaN is reported as a failure rather than returned.
        If Single.IsNaN(ArrSingle(0)) = True Then                           'Check if Value is Not a Number
            Mbus_four_Byte_to_Single = False                                'Set Return Value if Value is Not a Number
        End If

        ' When the result is False, Single_val keeps its previous value.
        If Mbus_four_Byte_to_Single = True Then
            Single_val = ArrSingle(0)                                       'Copy Single Value to Single Array 
        End If
    End Function

    Public Sub Int16_to_Mbus_two_Byte(ByVal Int16_val As Int16, ByRef Byte1 As Byte, ByRef Byte2 As Byte)
        Dim ArrInt(2) As Int16                                              'Sort Int Array to Read and Write Values with ptr
        Dim Arr_byte(8) As [Byte]                                           'Byte     Array to Read and Write Values with ptr

        ArrInt(0) = Int16_val                                               'Copy  Int16 Value to Int Array
        Runtime.InteropServices.Marshal.Copy(ArrInt, 0, Ptr1, 1)            'Write Values to Universal Memory Location with ptr
        Runtime.InteropServices.Marshal.Copy(Ptr1, Arr_byte, 0, 2)          'Read  Values from Universal Memory Location with ptr
        ' For 0x1234 this gives Byte1=&H12 and Byte2=&H34, so a single register is sent high byte
        ' first.
        Byte1 = Arr_byte(1)                                                 'Most significant byte ... Second byte
        Byte2 = Arr_byte(0)                                                 'Most significant byte ... First byte
    End Sub

    Public Sub Mbus_two_Byte_to_Int16(ByVal Byte1 As Byte, ByVal Byte2 As Byte, ByRef Int16_val As Int16)
        Dim ArrInt(2) As Int16                                              'Sort Int Array to Read and Write Values with ptr
        Dim Arr_byte(8) As [Byte]                                           'Byte     Array to Read and Write Values with ptr

        ' Byte1 is taken as the high byte, so &H12,&H34 gives 0x1234. &HFF,&HFF gives -1, because
        ' the result is signed.
        Arr_byte(0) = Byte2                                                 'Copy Most significant byte ... First byte
        Arr_byte(1) = Byte1                                                 'Copy Most significant byte ... Second byte
        Runtime.InteropServices.Marshal.Copy(Arr_byte, 0, Ptr1, 2)          'Write Values to Universal Memory Location with ptr
        Runtime.InteropServices.Marshal.Copy(Ptr1, ArrInt, 0, 1)            'Read  Values from Universal Memory Location with ptr
        Int16_val = ArrInt(0)                                               'Copy  Int Value to Int16 Value
    End Sub

    ''' <summary>
    ''' This reinterprets the 32 bits without any numeric conversion. 1065353216 (0x3F800000) gives
    ''' 1.0, not 1065353216.0.
    ''' </summary>
    Public Function Int32_to_Single(ByVal Int32_val As Int32, ByRef Single_val As Single) As Boolean
        Dim ArrInt(2) As Int32                                              'Integer Array to Read and Write Values with ptr
        Dim ArrSingle(2) As Single                                          'Float Array to Read and Write Values with ptr
        Int32_to_Single = True

        ArrInt(0) = Int32_val                                               'Copy Int32 Value to Integer Array 
        Try
            Runtime.InteropServices.Marshal.Copy(ArrInt, 0, Ptr1, 1)        'Write Values to Universal Memory Location with ptr
            Runtime.InteropServices.Marshal.Copy(Ptr1, ArrSingle, 0, 1)     'Read  Values from Universal Memory Location with ptr
        Catch ex As Exception
            Int32_to_Single = False                                         'Set Return Value if Copy Error
        End Try

        ' Int32 patterns in the NaN range return False and leave Single_val unchanged.
        If Single.IsNaN(ArrSingle(0)) = True Then                           'Check if Value is Not a Number
            Int32_to_Single = False                                         'Set Return Value if Value is Not a Number
        End If

        If Int32_to_Single = True Then
            Single_val = ArrSingle(0)                                       'Copy Single Value to Single Array
        End If
    End Function

    ''' <summary>
    ''' This is the reverse bit copy: 1.0 gives 1065353216, not 1.
    ''' </summary>
    Public Function Single_to_Int32(ByVal Single_val As Single, ByRef Int32_val As Int32) As Boolean
        Dim ArrInt(2) As Int32                                              'Integer Array to Read and Write Values with ptr
        Dim ArrSingle(2) As Single                                          'Float Array to Read and Write Values with ptr
        Single_to_Int32 = True

        If Single.IsNaN(Single_val) = True Then                             'Check if Value is Not a Number
            Single_to_Int32 = False                                         'Set Return Value if Value is Not a Number
        Else
            ArrSingle(0) = Single_val                                       'Copy Single Value to Single Array
        End If

        If Single_to_Int32 = True Then
            Try
                Runtime.InteropServices.Marshal.Copy(ArrSingle, 0, Ptr1, 1) 'Write Values to Universal Memory Location with ptr
                Runtime.InteropServices.Marshal.Copy(Ptr1, ArrInt, 0, 1)    'Read  Values from Universal Memory Location with ptr
            Catch ex As Exception
                Single_to_Int32 = False                                     'Set Return Value if Copy Error
            End Try
        End If
        If Single_to_Int32 = True Then
            Int32_val = ArrInt(0)                                           'Copy  Int Value to Int32 Value
        End If
    End Function

    ''' <summary>
    ''' This splits one byte into eight flags, lowest bit first. Mbus_eight_Boolean_to_Byte is its
    ''' inverse.
    ''' </summary>
    Public Sub Byte_to_Mbus_eight_Boolean(ByVal Byte_val As Byte, ByRef B1 As Boolean, ByRef B2 As Boolean, ByRef B3 As Boolean, ByRef B4 As Boolean, ByRef B5 As Boolean, ByRef B6 As Boolean, ByRef B7 As Boolean, ByRef B8 As Boolean)
        Dim ArrBoolean(8) As Boolean                                        'Boolean Array to Boolean Value Copy
        Dim bytei As Integer                                                'Integer with "i" Conter for Bit and Byte Value Copy

        For bytei = 0 To 7
            ' Bit n of Byte_val goes to ArrBoolean(n). For &H05 this sets indexes 0 and 2 to True.
            ArrBoolean(bytei) = CBool((Byte_val >> (bytei And &H7)) And 1)  'Shift bit of Byte Value in Boolean True or False
        Next

        ' B1 is bit 0, the least significant bit, and B8 is bit 7.
        B1 = ArrBoolean(0)                                                  'Most significant bit ... B1
        B2 = ArrBoolean(1)                                                  'Most significant bit ... B2
        B3 = ArrBoolean(2)                                                  'Most significant bit ... B3
        B4 = ArrBoolean(3)                                                  'Most significant bit ... B4
        B5 = ArrBoolean(4)                                                  'Most significant bit ... B5
        B6 = ArrBoolean(5)                                                  'Most significant bit ... B6
        B7 = ArrBoolean(6)                                                  'Most significant bit ... B7
        B8 = ArrBoolean(7)                                                  'Most significant bit ... B8
    End Sub

    Public Sub Mbus_eight_Boolean_to_Byte(ByVal B1 As Boolean, ByVal B2 As Boolean, ByVal B3 As Boolean, ByVal B4 As Boolean, ByVal B5 As Boolean, ByVal B6 As Boolean, ByVal B7 As Boolean, ByVal B8 As Boolean, ByRef Byte_val As Byte)
        ' CInt(True) is -1 in Visual Basic, so it is negated and masked to 1. B1 lands in bit 0,
        ' so B1 and B8 both True give &H81.
        Byte_val = CByte(-CInt(B1) And &H1)                                 'Most significant bit ... B1
        Byte_val = CByte(Byte_val Or ((-CInt(B2) And &H1) << 1))            'Most significant bit ... B2
        Byte_val = CByte(Byte_val Or ((-CInt(B3) And &H1) << 2))            'Most significant bit ... B3
        Byte_val = CByte(Byte_val Or ((-CInt(B4) And &H1) << 3))            'Most significant bit ... B4
        Byte_val = CByte(Byte_val Or ((-CInt(B5) And &H1) << 4))            'Most significant bit ... B5
        Byte_val = CByte(Byte_val Or ((-CInt(B6) And &H1) << 5))            'Most significant bit ... B6
        Byte_val = CByte(Byte_val Or ((-CInt(B7) And &H1) << 6))            'Most significant bit ... B7
        Byte_val = CByte(Byte_val Or ((-CInt(B8) And &H1) << 7))            'Most significant bit ... B8
    End Sub

End Module
