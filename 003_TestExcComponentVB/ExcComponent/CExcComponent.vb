''' <summary>
''' The component that TestExcComponentVB tests: it raises an exception for its caller to catch.
''' </summary>
Public Class CExcComponent
    ' Not inlined into the caller (Mono would), so that the exception's Source names this component.
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Sub TestException()
        Throw New Exception("Exception raised by the component ExcComponent.CExcComponent")
    End Sub
End Class
