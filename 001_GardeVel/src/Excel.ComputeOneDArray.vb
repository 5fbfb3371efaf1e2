Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel
	
	' *** Description:
	'  Returns the result of function applied to argument indicated
	'  in passed object variable.  Best used as a private function
	'  after object resolution.  Useful for ComputeOneDArray().

	' @***************************************************@
	Public Function RunFunction(ByVal objValue As Object, ByVal intFunction As FunctionType, Optional ByVal dblNumber As Double = 0) As Object

		' Any failure inside a case skips its assignment, so the function returns Nothing instead
		' of raising an error, and the caller stores Nothing in that element.
		On Error Resume Next

		Select Case intFunction
			Case FunctionType.xloABS
				RunFunction = Math.Abs(objValue)

			Case FunctionType.xloACOS
				RunFunction = objExcel.Acos(objValue)

			Case FunctionType.xloACOSH
				RunFunction = objExcel.Acosh(objValue)

			Case FunctionType.xloASIN
				RunFunction = objExcel.Asin(objValue)

			Case FunctionType.xloASINH
				RunFunction = objExcel.Asinh(objValue)

			Case FunctionType.xloATAN
				RunFunction = Math.Atan(objValue)

			Case FunctionType.xloATANH
				RunFunction = objExcel.Atanh(objValue)

			Case FunctionType.xloCOS
				RunFunction = Math.Cos(objValue)

			Case FunctionType.xloCOSH
				RunFunction = objExcel.Cosh(objValue)

			Case FunctionType.xloDAY
				RunFunction = DateAndTime.Day(objValue)

			Case FunctionType.xloDEGREES
				RunFunction = objExcel.Degrees(objValue)

			Case FunctionType.xloEVEN
				RunFunction = objExcel.Even(objValue)

			Case FunctionType.xloEXP
				RunFunction = Math.Exp(objValue)

			Case FunctionType.xloFACT
				RunFunction = objExcel.Fact(objValue)

			Case FunctionType.xloFISHER
				RunFunction = objExcel.Fisher(objValue)

			Case FunctionType.xloFISHERINV
				RunFunction = objExcel.FisherInv(objValue)

			Case FunctionType.xloGAMMALN
				RunFunction = objExcel.GammaLn(objValue)

			Case FunctionType.xloHOUR
				RunFunction = Hour(objValue)

			Case FunctionType.xloINT
				RunFunction = Int(objValue)

			Case FunctionType.xloLN
				RunFunction = objExcel.Ln(objValue)

			Case FunctionType.xloLOG10
				RunFunction = objExcel.Log10(objValue)

			Case FunctionType.xloMINUTE
				RunFunction = Minute(objValue)

			Case FunctionType.xloMONTH
				RunFunction = Month(objValue)

			Case FunctionType.xloNORMSDIST
				RunFunction = objExcel.NormSDist(objValue)

			Case FunctionType.xloNORMSINV
				RunFunction = objExcel.NormSInv(objValue)

			Case FunctionType.xloODD
				RunFunction = objExcel.Odd(objValue)

			Case FunctionType.xloRADIANS
				RunFunction = objExcel.Radians(objValue)

			Case FunctionType.xloSECOND
				RunFunction = Second(objValue)

			Case FunctionType.xloSIGN
				RunFunction = Math.Sign(objValue)

			Case FunctionType.xloSIN
				RunFunction = Math.Sin(objValue)

			Case FunctionType.xloSINH
				RunFunction = objExcel.Sinh(objValue)

			Case FunctionType.xloSQRT
				RunFunction = Math.Sqrt(objValue)

			Case FunctionType.xloTAN
				RunFunction = Math.Tan(objValue)

			Case FunctionType.xloTANH
				RunFunction = objExcel.Tanh(objValue)

			Case FunctionType.xloYEAR
				RunFunction = Year(objValue)

		End Select

	End Function
	
	' *** Description:
	'  Compute X,Y...Z individually for each element of given one
	'  dimensional array. May apply mathematical functions to array
	'  elements e.g. +,-,/,*,exponent,log,sin,tan,...etc.

	' @***************************************************@
	Public Function ComputeOneDArray(ByRef objArray As Object, ByVal intCompute As ComputeType, ByVal dblNumber As Object, Optional ByVal intFunction As FunctionType = FunctionType.xloABS) As Short
		
		Dim i As Integer
		Dim L As Integer
		Dim U As Integer
		
		' If there is no proper array error out
		On Error GoTo ComputeOneDArray_Error

		' Status codes are 1 for success, -1 for not an array, -2 for a code out of range and -3
		' for a runtime error.
		If Not IsArray(objArray) Then
			ComputeOneDArray = -1
			Exit Function
		End If
		
		' Function-constant and formula values are checked here
		If (intCompute < 0 Or intCompute > 7) Or (intFunction < 0 Or intFunction > 34) Then
			ComputeOneDArray = -2
			Exit Function
		End If
		
		' Bounds are read once, so arrays that do not start at zero are handled.
		L = LBound(objArray)
		U = UBound(objArray)
		
		' Enter main program loop
		For i = L To U
			' Elements are changed in place through ByRef. If an error stops the loop partway,
			' earlier elements keep their new values while the result is -3.
			Select Case intCompute
				Case ComputeType.xloAdd

					' Computes X + Y
					objArray(i) = objArray(i) + dblNumber

				Case ComputeType.xloSubtract

					' Computes X - Y
					objArray(i) = objArray(i) - dblNumber

				Case ComputeType.xloMultiply

					' Computes X * Y
					objArray(i) = objArray(i) * dblNumber

				Case ComputeType.xloDivide

					' Computes X / Y
					objArray(i) = objArray(i) / dblNumber

				Case ComputeType.xloExponent

					' Computes X to the power of Y
					objArray(i) = objArray(i) ^ dblNumber

				Case ComputeType.xloRound

					' Computes Round(X, Y) to the Y places
					objArray(i) = System.Math.Round(objArray(i), CInt(dblNumber))

				Case ComputeType.xloRunFunction

					' Computes function(X) or function(X,Y)
					objArray(i) = RunFunction(objArray(i), intFunction, dblNumber)
					
				Case ComputeType.xloCustom
					' Replace "?" with value.
					objArray(i) = Replace(dblNumber, "?", objArray(i))
					
			End Select
			
		Next i
		
		' Program finished
		ComputeOneDArray = 1
		Exit Function
		
ComputeOneDArray_Error: 

		' Tell them there has been an error
		ComputeOneDArray = -3
		
	End Function
	
End Class
