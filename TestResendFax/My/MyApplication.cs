namespace TestResendFax.My {
    internal partial class MyApplication {
    }
}
