namespace TestResendFax.My {
    
    
    internal sealed partial class MySettings {
    }
}
