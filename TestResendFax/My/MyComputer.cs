namespace TestResendFax.My {
    
    
    internal partial class MyComputer {
    }
}
