''' <summary>
''' The add-in's application and computer services under another name: delegates to My.Application
''' and My.Computer.
''' </summary>
Public NotInheritable Class RevitSupport

    Friend Shared ReadOnly AppServices As New RevitSupportServices

    Friend NotInheritable Class RevitSupportServices
        Friend ReadOnly Property Application As Microsoft.VisualBasic.ApplicationServices.ApplicationBase
            Get
                Return My.Application
            End Get
        End Property

        Friend ReadOnly Property Computer As Microsoft.VisualBasic.Devices.Computer
            Get
                Return My.Computer
            End Get
        End Property
    End Class

End Class
