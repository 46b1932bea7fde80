''' <summary>
''' General delegates for Control.Invoke and threads. The parameters are Objects, so any method
''' with the same number of parameters can be passed with AddressOf.
''' </summary>
Namespace Handlers
    Public Delegate Sub NoParameterHandler()
    Public Delegate Sub OneParameterHandler(ByVal par1 As Object)
    Public Delegate Sub TwoParameterHandler(ByVal par1 As Object, ByVal par2 As Object)
    Public Delegate Sub ThreeParameterHandler(ByVal par1 As Object, ByVal par2 As Object, ByVal par3 As Object)
    Public Delegate Sub FourParameterHandler(ByVal par1 As Object, ByVal par2 As Object, ByVal par3 As Object, ByVal par4 As Object)
End Namespace
