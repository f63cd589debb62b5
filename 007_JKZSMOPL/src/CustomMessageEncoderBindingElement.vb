Imports System.ServiceModel.Channels

''' <summary>
''' Kodowanie komunikatów usługi: opakowuje podany koder tekstowy i przekazuje mu całą pracę.
''' </summary>
Public Class CustomMessageEncoderBindingElement
    Inherits MessageEncodingBindingElement

    ''' <summary>
    ''' This is the wrapped element; every member below hands its work to it.
    ''' </summary>
    Private ReadOnly Koder As MessageEncodingBindingElement

    Public Sub New(ByVal _Koder As MessageEncodingBindingElement)
        Koder = _Koder
    End Sub

    Public Overrides Property MessageVersion As MessageVersion
        Get
            ' The version is read from and written to the wrapped element, so both always agree.
            Return Koder.MessageVersion
        End Get
        Set(value As MessageVersion)
            Koder.MessageVersion = value
        End Set
    End Property

    Public Overrides Function CreateMessageEncoderFactory() As MessageEncoderFactory
        Return Koder.CreateMessageEncoderFactory()
    End Function

    Public Overrides Function Clone() As BindingElement
        ' The inner element is cloned too, so a copy never shares it with the original.
        Return New CustomMessageEncoderBindingElement(CType(Koder.Clone(), MessageEncodingBindingElement))
    End Function

    Public Overrides Function GetProperty(Of T As Class)(ByVal context As BindingContext) As T
        ' The wrapped element answers first. Only when it returns Nothing is the next element down
        ' the binding stack asked.
        Return If(Koder.GetProperty(Of T)(context), context.GetInnerProperty(Of T)())
    End Function

    Public Overrides Function BuildChannelFactory(Of TChannel)(ByVal context As BindingContext) As IChannelFactory(Of TChannel)
        ' Adding itself to the parameters lets the transport below find this encoding element. The
        ' rest of the stack is then built under it.
        context.BindingParameters.Add(Me)
        Return context.BuildInnerChannelFactory(Of TChannel)()
    End Function

End Class
