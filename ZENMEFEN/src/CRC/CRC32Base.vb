Imports System.Text
Namespace CRC
    ''' <summary>
    ''' The defaults are polynomial 0x1021, preload 0xFFFF, no reflection and no final XOR. The
    ''' ASCII bytes of "123456789" give 0x29B1. LastCRC keeps the latest result for Bytes and
    ''' UShort.
    ''' </summary>
    Public Class CRC16CCITT
        Implements ICRC16, ICRC
        Private Tool As CRCTool
        Private LastCRC As UShort
        Public Sub New()
            Tool = New CRCTool(CRCTool.CRCCode.CRC_CCITT, _
                               CRCTool.CRCInitialValueEnum.CRC_CCITTStd, _
                               CRCTool.CRCPolyEnum.CRC_CCITTNormal)
        End Sub
        ''' <summary>
        ''' Both values are cast to the enums without checking, so any 16-bit value is accepted.
        ''' Poly is read most-significant-bit first, with the x^16 term implied.
        ''' </summary>
        <CLSCompliant(False)> Public Sub New(ByVal InitialValue As UShort, ByVal Poly As UShort)
            Tool = New CRCTool(CRCTool.CRCCode.CRC_CCITT, CType(InitialValue, CRCTool.CRCInitialValueEnum), _
            CType(Poly, CRCTool.CRCPolyEnum))
        End Sub
        <CLSCompliant(False)> Public Function GetUShort(ByVal Buf() As Byte) As UShort Implements ICRC16.GetUShort
            Return GetUShort(Buf, 0, Buf.Length)
        End Function
        <CLSCompliant(False)> Public Function GetUShort(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As UShort Implements ICRC16.GetUShort
            ' The tool masks its result to 16 bits, so the conversion to UShort cannot overflow.
            LastCRC = CType(Tool.CRCBitByBitFast(Buf, StartIndex, Count), UShort)
            Return LastCRC
        End Function
        Public Function GetBytes(ByVal Buf() As Byte) As Byte() Implements ICRC.GetBytes
            Return BitConverter.GetBytes(GetUShort(Buf))
        End Function
        Public Function GetBytes(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As Byte() Implements ICRC.GetBytes
            Return BitConverter.GetBytes(GetUShort(Buf, StartIndex, Count))
        End Function
        Public ReadOnly Property Bytes As Byte() Implements ICRC.Bytes
            Get
                Return BitConverter.GetBytes(LastCRC)
            End Get
        End Property

        <CLSCompliant(False)> Public ReadOnly Property [UShort]() As UShort Implements ICRC16.[UShort]
            Get
                Return Me.LastCRC
            End Get
        End Property
    End Class
    ''' <summary>
    ''' The defaults are polynomial 0x8005, preload 0, reflected input and output, and no final XOR.
    ''' "123456789" gives 0xBB3D.
    ''' </summary>
    Public Class CRC16 'Any class provides basic methods of getting arrays or numeric values
        Implements ICRC16, ICRC
        Private Tool As CRCTool
        Private LastCRC As UShort
        Public Sub New()
            Tool = New CRCTool(CRCTool.CRCCode.CRC16, _
                               CRCTool.CRCInitialValueEnum.CRC16Std, _
                               CRCTool.CRCPolyEnum.CRC16Std)
        End Sub
        <CLSCompliant(False)> Public Sub New(ByVal InitialValue As UShort, ByVal Poly As UShort)

            Tool = New CRCTool(CRCTool.CRCCode.CRC16, CType(InitialValue, CRCTool.CRCInitialValueEnum), _
            CType(Poly, CRCTool.CRCPolyEnum))
        End Sub
        <CLSCompliant(False)> Public Function GetUShort(ByVal Buf() As Byte) As UShort Implements ICRC16.GetUShort
            Return GetUShort(Buf, 0, Buf.Length)
        End Function
        <CLSCompliant(False)> Public Function GetUShort(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As UShort Implements ICRC16.GetUShort
            LastCRC = CType(Tool.CRCBitByBitFast(Buf, StartIndex, Count), UShort)
            Return LastCRC
        End Function
        Public Function GetBytes(ByVal Buf() As Byte) As Byte() Implements ICRC.GetBytes
            Return BitConverter.GetBytes(GetUShort(Buf))
        End Function
        Public Function GetBytes(ByVal Buf() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As Byte() Implements ICRC.GetBytes
            Return BitConverter.GetBytes(GetUShort(Buf, StartIndex, Count))
        End Function

        Public ReadOnly Property Bytes As Byte() Implements ICRC.Bytes
            Get
                Return BitConverter.GetBytes(LastCRC)
            End Get
        End Property
        <CLSCompliant(False)> Public ReadOnly Property [UShort]() As UShort Implements ICRC16.[UShort]
            Get
                Return Me.LastCRC
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Основной класс, вычисляющий контрольную сумму
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class CRCTool
        'Типы CRC
        Enum CRCCode
            ''' <summary>
            ''' The code fixes width, final XOR and reflection in New. Only the initial value and
            ''' polynomial come from the other two arguments.
            ''' </summary>
            CRC_CCITT
            CRC16
            CRC32
        End Enum

        'Начальные значения в соответствии с типом CRC
        Public Enum CRCInitialValueEnum As UInteger
            CRC_CCITTStd = &HFFFFUI
            CRC16Std = &H0UI
            CRC32Std = &HFFFFFFFFUI
        End Enum

        'Полиномы в соответствии с типом CRC
        Public Enum CRCPolyEnum As ULong
            ''' <summary>
            ''' Every method shifts the register left and takes the polynomial in normal form
            ''' without its top term. Reflection comes only from RefIn and RefOut, and the reversed
            ''' constants are used exactly as given.
            ''' </summary>
            CRC_CCITTNormal = &H1021UL
            CRC_CCITTReversed = &H8408UL
            CRC_CCITTReveresedOfReciprocal = &H8810UL
            CRC16Std = &H8005UL
            CRC32Std = &H4C11DB7UL
        End Enum
        '========== Параметры модели CRC ==========

        Private Order As Integer = 16 ' n - разрядность (CRC-n)
        Private Polynom As ULong = &H1021 ' Генераторный полином
        Private Direct As Integer = 1
        ''' <summary>
        ''' CRCInit_Direct and CRCInit_NonDirect are derived from this field only in New, so
        ''' changing it afterwards affects no calculation.
        ''' </summary>
        Public CRCInit As ULong = &HFFFF ' Начальное состояние регистра
        Private CRCXOR As ULong = 0 ' XOR выходного значения
        Private RefIn As Integer = 0 ' Отражать входные байты
        Private RefOut As Integer = 0 ' Отражать выходное значение
        '========== Рабочие переменные ==========

        Private CRCMask, CRCHighBit, CRCInit_Direct, CRCInit_NonDirect As ULong
        Private CRCTab(255) As ULong ' Таблица CRC

        ''' <summary>
        ''' A CodingType outside the three cases keeps the field defaults, including polynomial
        ''' 0x1021, and ignores CRCInitialValue and CRCPoly.
        ''' </summary>
        Public Sub New(ByVal CodingType As CRCCode, ByVal CRCInitialValue As CRCInitialValueEnum, _
        ByVal CRCPoly As CRCPolyEnum)
            Select Case CodingType

                Case CRCCode.CRC_CCITT
                    Order = 16 ' n - разрядность (CRC-n)
                    Direct = 1
                    Polynom = CRCPoly ' Генераторный полином
                    CRCInit = CRCInitialValue ' Начальное состояние регистра
                    CRCXOR = &H0 ' XOR выходного значения
                    RefIn = &H0 ' Отражать входные байты
                    RefOut = &H0 ' Отражать выходное значение

                Case CRCCode.CRC16
                    Order = 16 ' n - разрядность (CRC-n)
                    Direct = 1
                    Polynom = CRCPoly ' Генераторный полином
                    CRCInit = CRCInitialValue ' Начальное состояние регистра
                    CRCXOR = &H0 ' XOR выходного значения
                    RefIn = &H1 ' Отражать входные байты
                    RefOut = &H1 ' Отражать выходное значение

                Case CRCCode.CRC32
                    Order = 32 ' n - разрядность (CRC-n)
                    Direct = 1
                    Polynom = CRCPoly ' Генераторный полином
                    CRCInit = CRCInitialValue ' Начальное состояние регистра
                    CRCXOR = &HFFFFFFFFUL ' XOR выходного значения
                    RefIn = &H1 ' Отражать входные байты
                    RefOut = &H1 ' Отражать выходное значение

            End Select
            ' Маски usShort и usInteger, подчисляемые в зависимости от порядка 
            ' модели
            CRCMask = ((1UL << (Order - 1)) - 1) << 1 Or 1 ' Маска для значения CRCInit
            ' Старший бит для упрощения подсчёта CRC
            CRCHighBit = 1UL << (Order - 1)

            ' Must come after RefIn, Order, CRCMask and CRCHighBit are set, since the table is
            ' built from them. For Order 16 the mask is 0xFFFF and the high bit 0x8000; for Order
            ' 32 they are 0xFFFFFFFF and 0x80000000.
            Generate_CRC_Table()

            ' Здесь начальное состояние CRC перед проведением расчётов переводится 
            ' в состояние, соответствующее режиму вычисления.
            ' Для прямого метода - инвертируем, если указана инверсия выходного
            ' значения. При табличном расчёте в обратном (не прямом) порядке 
            ' это делать не обязательно, эта работа будет проделана далее
            ' автоматически, алгоритмически. Но сделать это надо, если по каким-
            ' либо соображениям расчёт проводится побитно в обратном порядке.
            ' - Находим CRCInit_Direct и CRCInit_NonDirect ( необходимые начальные 
            ' значения для
            ' вычисления в прямом и обратном методах и в табличном и побитовом
            ' соответственно ):
            Dim CRC As ULong
            Dim i As Integer
            If Direct = 0 Then ' Обратный порядок вычисления
                CRCInit_NonDirect = CRCInit
                CRC = CRCInit
                ' Shifting Order zero bits through the register turns the augmented start value
                ' into the direct one.
                For i = 0 To Order - 1
                    Dim bit As ULong = (CRC And CRCHighBit)
                    CRC = (CRC << 1)
                    If bit <> 0 Then CRC = CRC Xor Polynom
                Next i
                CRC = (CRC And CRCMask)
                CRCInit_Direct = CRC
            Else ' Прямой порядок вычисления
                CRCInit_Direct = CRCInit
                CRC = CRCInit
                For i = 0 To Order - 1
                    ' Runs one register step backwards: a set low bit means the polynomial was
                    ' applied, so XOR clears it and the high bit shifted out is restored. This
                    ' inverts only when Polynom has bit 0 set. A preload of 0 leaves both start
                    ' values 0.
                    Dim bit As ULong = (CRC And &H1)
                    If (CRC And &H1) <> 0 Then CRC = CRC Xor Polynom
                    CRC = (CRC >> 1)
                    If bit <> 0 Then CRC = CRC Or CRCHighBit
                Next i
                CRCInit_NonDirect = CRC
            End If
        End Sub

        ' Вычисление CRC методом табличного алгоритмаления ( Table Fast ).
        ' В основном цикле значение CRC вычисляется путём табличного алгоритмаления
        ' старшего байта регистра.
        Public Function CRCTableFast(ByVal p() As Byte, ByVal StartIndex As Integer, _
        ByVal Count As Integer) As ULong
            ' Direct table method. It starts from CRCInit_Direct and needs no trailing zero bytes.
            ' With RefIn set, the register is kept bit-reversed and the low byte is consumed.
            Dim CRC As ULong
            Dim i As Integer

            CRC = CRCInit_Direct
            ' Если RefIn, то значение CRCInitDirect находилось из значения CRCInit
            ' отражением, которое сделало старший бит младшим.
            ' Соответственно, это условие эквивалентно равенству:
            '         If ((RefIn != 0) && (RefOut == 0) || (RefIn == 0) && (RefOut != 0))
            If RefIn <> 0 Then
                CRC = Reflect(CRC, Order)
            End If

            If RefIn = 0 Then
                For i = StartIndex To StartIndex + Count - 1
                    ' And binds tighter than Xor, so the index is the register's top byte XOR the
                    ' data byte, always 0 to 255.
                    CRC = (CRC << 8) Xor CRCTab((CRC >> (Order - 8)) And &HFF& Xor p(i))
                Next i
            Else ' Если CRC-алгоритм необходимо проводить в обратном порядке (от
                ' младших бит к старшим), то алгоритмать будет младший байт
                For i = StartIndex To StartIndex + Count - 1
                    CRC = (CRC >> 8) Xor CRCTab((CRC And &HFF) Xor p(i))
                Next i
            End If

            ' With RefIn set the register is already reflected, so a second reflection is needed
            ' only when RefOut differs.
            If (RefOut Xor RefIn) <> 0 Then
                CRC = Reflect(CRC, Order)
            End If

            CRC = CRC Xor CRCXOR
            CRC = CRC And CRCMask

            Return CRC
        End Function

        ' Вычисление CRC методом табличного алгоритмаления ( Table ).
        ' В основном цикле значение CRC вычисляется путём табличного алгоритмаления
        ' старшей части регистра.
        Public Function CRCTable(ByVal p() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As ULong
            ' Augmented table method. It starts from CRCInit_NonDirect and shifts data bytes into
            ' the register, so the message must be flushed with zeros afterwards.
            Dim CRC As ULong
            CRC = CRCInit_NonDirect

            If RefIn <> 0 Then
                CRC = Reflect(CRC, Order)
            End If
            Dim i As Integer
            If RefIn = 0 Then
                For i = StartIndex To StartIndex + Count - 1
                    CRC = ((CRC << 8) Or p(i)) Xor CRCTab((CRC >> (Order - 8)) And &HFF)
                Next
            Else
                For i = StartIndex To StartIndex + Count - 1
                    ' Если CRC-алгоритм необходимо проводить в обратном порядке (от
                    ' младших бит к старшим), то алгоритмать будет младший байт
                    CRC = ((CRC >> 8) Or (CULng(p(i)) << (Order - 8))) Xor CRCTab(CRC And &HFF)
                Next
            End If

            ' Flushes with Order \ 8 zero bytes, two for CRC-16 and four for CRC-32, so Order must
            ' be a multiple of 8.
            If RefIn = 0 Then
                For i = 0 To (Order \ 8) - 1
                    CRC = (CRC << 8) Xor CRCTab((CRC >> (Order - 8)) And &HFF&)
                Next
            Else ' Проделывается та же работа, что и в цикле над
                ' p, только значением p является CRC
                For i = 0 To (Order \ 8) - 1
                    CRC = (CRC >> 8) Xor CRCTab(CRC And &HFF&)
                Next
            End If

            If (RefOut Xor RefIn) <> 0 Then
                CRC = Reflect(CRC, Order)
            End If
            CRC = CRC Xor CRCXOR
            CRC = CRC And CRCMask

            Return CRC
        End Function

        ' Вычисление CRC методом прямого побитового бегания.
        Public Function CRCBitByBit(ByVal p() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As ULong
            '8 bytes were chosen to avoid problems and simplicity while rewritting
            Dim CRC, Bits, Bit As ULong
            ' Augmented bitwise method: message bits enter at the low end and Order zero bits
            ' follow. It matches the direct methods only because it starts from CRCInit_NonDirect.
            Dim i As Integer ' Index of element in CRC
            'message has count of elements
            CRC = CRCInit_NonDirect
            For i = StartIndex To StartIndex + Count - 1
                Bits = p(i)

                If RefIn <> 0 Then
                    Bits = Reflect(Bits, 8)
                End If
                Bit = CULng(&H80UL)
                While Bit <> 0
                    Dim BitResult As ULong = CRC And CRCHighBit
                    CRC = (CRC << 1)
                    If (Bits And Bit) <> 0 Then CRC = CRC Or &H1
                    If (BitResult) <> 0 Then
                        CRC = CRC Xor Polynom
                    End If
                    Bit >>= 1
                End While
            Next i
            ' Проводится cyclic shift регистра с учётом n нулей в конце
            ' и выбранного полинома.
            For i = 0 To Order - 1
                Dim BitResult As ULong = CRC And CRCHighBit
                CRC = (CRC << 1)
                If (BitResult) <> 0 Then
                    CRC = CRC Xor Polynom
                End If
            Next i
            If RefOut <> 0 Then
                CRC = Reflect(CRC, Order)
            End If
            CRC = CRC Xor CRCXOR
            CRC = CRC And CRCMask
            Return CRC
        End Function

        ' Вычисление CRC методом прямого побитового бегания ( упрощённый ).
        ' ( по причине отличного от нуля значения CRCInit, а также отсутствию в
        ' цикле над p вычислений, уже занесённых в таблицу )
        Public Function CRCBitByBitFast(ByVal p() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As ULong
            ' Direct bitwise method used by CRC16, CRC16CCITT and CRC32. Each message bit is XORed
            ' against the register's top bit instead of being shifted in, so no zeros are
            ' appended.
            Dim i As Integer ' Index of element in CRC
            Dim CRC As ULong
            Dim bits, bit, xor_bit As ULong
            CRC = CRCInit_Direct
            For i = StartIndex To StartIndex + Count - 1
                bits = p(i)
                If (RefIn <> 0) Then bits = Reflect(bits, 8)
                bit = &H80
                While (bit > 0)
                    ' Bits above Order pile up in the ULong as the register shifts left. They
                    ' never reach lower bits, and Reflect and CRCMask drop them at the end.
                    xor_bit = CRC And CRCHighBit
                    CRC = CRC << 1
                    If (bits And bit) > 0 Then xor_bit = xor_bit Xor CRCHighBit
                    If (xor_bit > 0) Then CRC = CRC Xor Polynom
                    bit = bit >> 1
                End While
            Next

            If (RefOut > 0) Then CRC = Reflect(CRC, Order)
            CRC = (CRC Xor CRCXOR)
            CRC = (CRC And CRCMask)
            Return CRC
        End Function

        ' Вычисление CRC методом прямого побитового бегания ( Example ).
        ' Метод приведён в документации к Filer2
        Public Function CalcCRCITT(ByVal p() As Byte, ByVal StartIndex As Integer, ByVal Count As Integer) As UShort
            ' Uses fixed parameters regardless of the instance: preload 0xFFFF, polynomial 0x1021,
            ' most significant bit first and no final XOR, the same as the CRC16CCITT defaults.
            Dim i As Integer ' Index of element in CRC
            Dim sum As UInteger = &HFFFF
            Dim bits As UInteger
            For i = StartIndex To StartIndex + Count - 1 Step 1
                bits = CType(p(i), UInteger) << 8
                For j As Integer = 0 To 7 Step 1
                    If ((sum Xor bits) And &H8000) Then
                        sum = (sum << 1) Xor &H1021UI
                    Else
                        sum = sum << 1
                    End If
                    bits = bits << 1
                Next
            Next
            ' Shifts leave bits above 15 in the UInteger, but only bit 15 is ever tested, so they
            ' matter only until this mask.
            sum = sum And &HFFFF ' Очистка от возможных ошибок
            Return CType(sum, UShort)
        End Function
        ''' <summary>
        ''' Reverses the low bitnum bits of crc and drops any higher bits. Example: Reflect(&amp;H1,
        ''' 8) is &amp;H80, and Reflect(&amp;H3, 16) is &amp;HC000.
        ''' </summary>
        Private Function Reflect(ByVal crc As ULong, ByVal bitnum As Integer) As ULong
            ' Вытаскиваем биты и вставляем в обратном порядке

            Dim j As ULong = 1
            Dim k, i As ULong
            k = 0
            i = 1UL << (bitnum - 1)
            While (i <> 0)
                If (crc And i) <> 0 Then k = k Or j

                j = j << 1
                i = i >> 1
            End While

            Return k
        End Function
        ' Составление таблицы
        Private Sub Generate_CRC_Table()
            Dim i, j As Integer
            For i = 0 To 255 Step 1
                ' Entry i is what byte i does to a zero register. With RefIn, the byte is
                ' reflected before the division and the entry after, so the reflected loops can
                ' index by the low byte.
                Dim CRC As ULong = CType(i, ULong)
                If (RefIn <> 0) Then CRC = Reflect(CRC, 8)
                CRC <<= Order - 8
                For j = 0 To 7 Step 1
                    Dim BitResult As ULong = CRC And CRCHighBit
                    CRC <<= 1
                    If (BitResult) <> 0 Then
                        CRC = CRC Xor Polynom
                    End If
                Next
                If (RefIn <> 0) Then
                    CRC = Reflect(CRC, Order)
                End If
                CRC = CRC And CRCMask
                CRCTab(i) = CRC
            Next
        End Sub
    End Class
End Namespace
