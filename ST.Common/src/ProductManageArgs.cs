namespace ST.Common
{
    /// <summary>
    /// Settings that go with the calls to the licence server.
    /// </summary>
    public class ProductManageArgs
    {
        /// <summary>
        /// How the licence server is reached: directly, through the system proxy or through the
        /// proxy at ProxyAddress ("http://host:port") with an optional user and password.
        /// </summary>
        public class ProxyOptionAgrs
        {
            public bool ProxyUse { get; set; }
            public bool ProxyFromSystemProperty { get; set; }
            public string ProxyAddress { get; set; } = "";
            public string ProxyUserID { get; set; } = "";
            public string ProxyUserPassWord { get; set; } = "";
        }
    }
}
