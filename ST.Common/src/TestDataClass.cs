namespace ST.Common
{
    /// <summary>
    /// Values of UserConfig.TestDataFlg.
    /// </summary>
    public class TestDataClass
    {
        public enum TestData
        {
            IS_TEST_USE = 1
        }
    }
}
