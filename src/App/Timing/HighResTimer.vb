#Region " HighResTimer "
Namespace App.Timing
	''' <summary>
	''' Encapsulates the 64-bit timer functions.
	''' </summary>
	Class HighResTimer
		'
		' KERNEL32.DLL EntryPoint for performance counter.
		'
		Private Declare Function QueryPerformanceCounter Lib "Kernel32.dll" Alias "QueryPerformanceCounter" (ByRef counter As Long) As Boolean
		'
		' KERNEL32.DLL Entry Point for the frequency.
		'
		Private Declare Function QueryPerformanceFrequency Lib "Kernel32.dll" Alias "QueryPerformanceFrequency" (ByRef frequency As Long) As Boolean

#Region "Private Member"
		Private m_llPerfStart As Long
		Private m_llPerfStop As Long
		Private m_llPerfFreq As Long
#End Region

		''' <summary>
		''' Start counter
		''' </summary>
		Public Sub Start()
			System.Threading.Thread.Sleep(0)
			QueryPerformanceCounter(m_llPerfStart)
		End Sub

		''' <summary>
		''' Stop counter
		''' </summary>
		Public Sub [Stop]()
			QueryPerformanceCounter(m_llPerfStop)
		End Sub

		''' <summary>
		''' Return Elapsed time from Start to Stop
		''' </summary>
		''' <returns>Elapsed time in seconds</returns>
		Public Function GetElapsedSeconds() As Double
			Return (m_llPerfStop - m_llPerfStart) / m_llPerfFreq
		End Function

#Region "Construction and Destruction"
		''' <summary>
		''' Init member
		''' </summary>
		Public Sub New()
			QueryPerformanceFrequency(m_llPerfFreq)
		End Sub
#End Region
	End Class
End Namespace
#End Region
