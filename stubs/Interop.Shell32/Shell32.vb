' Stand-in for the Shell32 COM interop assembly (Interop.Shell32). There is no COM on this
' machine: regdbstart.main loads this assembly from the resources, and nothing calls into it.
Namespace Shell32
End Namespace
