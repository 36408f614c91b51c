Imports System.Runtime.InteropServices

Namespace FlextNet

    ''' <summary>
    ''' Abstract base class for all objects related to Flexera Product Activation
    ''' Provides common functionality needed by all objects that derive from it.
    ''' </summary>
    Public MustInherit Class FlexObject
        Implements IDisposable

#Region "Constructor"

        ''' <summary>
        ''' Set by derived classes through native create calls. Zero means nothing is held.
        ''' </summary>
        Protected Handle As IntPtr = IntPtr.Zero
        Protected AppLibrary As FlexNet.CommonLibrary
        Protected Disposed As Boolean
        ''' <summary>
        ''' The Cdecl convention only matters when the delegate is marshalled to native code.
        ''' </summary>
        <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
        Public Delegate Sub CleanupDelegate(handle As IntPtr)

        ''' <summary>
        ''' Constructs a new FlexObject
        ''' </summary>
        ''' <param name="oappLibrary">Instance of the ActivationLibrary</param>        
        ''' <param name="ocleanup">Function delegate to release related License Process/Resources</param>
        Public Sub New(oappLibrary As FlexNet.CommonLibrary, ocleanup As CleanupDelegate)
            MyBase.New()
            AppLibrary = oappLibrary
            ' With Nothing here, Dispose only marks the object disposed and calls no native
            ' release.
            HandleDelete = ocleanup
        End Sub

#End Region

        Public Function GetHandle() As IntPtr
            Return Handle
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Runs the cleanup delegate at most once. Its exceptions are swallowed so disposal never
        ''' fails. Returns True only when the object was already disposed.
        ''' </summary>
        Protected Overridable Function Dispose(disposing As Boolean) As Boolean

            If Disposed Then
                Return True
            End If

            If Handle <> IntPtr.Zero And HandleDelete IsNot Nothing Then

                Try
                    HandleDelete(Handle)

                Catch
                End Try
                ' Zeroed even if the delegate failed, so a later call cannot release the same
                ' handle twice.
                Handle = IntPtr.Zero
            End If

            Disposed = True
            Return False
        End Function

        Protected HandleDelete As CleanupDelegate = Nothing


    End Class

End Namespace
