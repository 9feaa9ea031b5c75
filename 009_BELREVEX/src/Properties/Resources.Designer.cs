namespace BELREVEX.Sanktionslisten.HR.Plugin.Properties
{
    /// <summary>
    /// Strongly typed access to the resources in Resources.resx.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    resourceMan = new global::System.Resources.ResourceManager("BELREVEX.Sanktionslisten.HR.Plugin.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        internal static global::DevExpress.Utils.Svg.SvgImage copydatasource => (global::DevExpress.Utils.Svg.SvgImage)ResourceManager.GetObject("copydatasource", Culture);

        internal static string ARMUegDtyh => ResourceManager.GetString("ARMUegDtyh", Culture);
        internal static string A8Ctotjm5aKRFWgEnrx => ResourceManager.GetString("A8Ctotjm5aKRFWgEnrx", Culture);
        internal static string AVjtpsFQWzEq0QDFI7f => ResourceManager.GetString("AVjtpsFQWzEq0QDFI7f", Culture);
        internal static string AxQC9Tekf => ResourceManager.GetString("AxQC9Tekf", Culture);
        internal static string AJe7u6TH2f9S => ResourceManager.GetString("AJe7u6TH2f9S", Culture);
        internal static string SearchEmployeesText => ResourceManager.GetString("SearchEmployeesText", Culture);
        internal static string A2FSjNuNtsm50BeBLgS => ResourceManager.GetString("A2FSjNuNtsm50BeBLgS", Culture);
        internal static string ASCYQ0TGg8slF1Qwnzy => ResourceManager.GetString("ASCYQ0TGg8slF1Qwnzy", Culture);
        internal static string AH8F9pI5vNsDws013gc => ResourceManager.GetString("AH8F9pI5vNsDws013gc", Culture);
        internal static string ARNwRgKBt57ZfMDAdn7 => ResourceManager.GetString("ARNwRgKBt57ZfMDAdn7", Culture);
        internal static string A8FAvUJHOcAlo0aIbDT => ResourceManager.GetString("A8FAvUJHOcAlo0aIbDT", Culture);
        internal static string AEaU1HBVrW1sBqdatr7 => ResourceManager.GetString("AEaU1HBVrW1sBqdatr7", Culture);
        internal static string APASwOV4XM6KZuF7dFb => ResourceManager.GetString("APASwOV4XM6KZuF7dFb", Culture);
        internal static string A8j8KlAvJCrNfqpKidL => ResourceManager.GetString("A8j8KlAvJCrNfqpKidL", Culture);
        internal static string AfupSHd4VCfqwdp7WS1 => ResourceManager.GetString("AfupSHd4VCfqwdp7WS1", Culture);
        internal static string AdjAqQ4AKqRPLOFr84i => ResourceManager.GetString("AdjAqQ4AKqRPLOFr84i", Culture);
        internal static string A39hjFkjut8Y5SDQEuA => ResourceManager.GetString("A39hjFkjut8Y5SDQEuA", Culture);
        internal static string A8RYiEIFDJ9s3j53xhq => ResourceManager.GetString("A8RYiEIFDJ9s3j53xhq", Culture);
        internal static string APwTjjEDsIxKxRYwPV7 => ResourceManager.GetString("APwTjjEDsIxKxRYwPV7", Culture);
        internal static string A8sLj6AvH9b3Eh4Z9Pc => ResourceManager.GetString("A8sLj6AvH9b3Eh4Z9Pc", Culture);
        internal static string A7YulzyYMxZVvMvA7WW => ResourceManager.GetString("A7YulzyYMxZVvMvA7WW", Culture);
        internal static string ALAb5eBoJo58BnJmuF2 => ResourceManager.GetString("ALAb5eBoJo58BnJmuF2", Culture);
        internal static string AQs7R2kUhH1MwZZvvyk => ResourceManager.GetString("AQs7R2kUhH1MwZZvvyk", Culture);
        internal static string AHheReAl7pP4GTRT0oR => ResourceManager.GetString("AHheReAl7pP4GTRT0oR", Culture);
        internal static string A8gXQSTIdt5qDMG7Nma => ResourceManager.GetString("A8gXQSTIdt5qDMG7Nma", Culture);
        internal static string ACnbd4UP1vNwH9lPMrb => ResourceManager.GetString("ACnbd4UP1vNwH9lPMrb", Culture);
        internal static string AijTOuyhtsd3RKs7UiZ => ResourceManager.GetString("AijTOuyhtsd3RKs7UiZ", Culture);
        internal static string AGbY1PwYeaqAplhs6X1 => ResourceManager.GetString("AGbY1PwYeaqAplhs6X1", Culture);
        internal static string AWrl6KfaEBfqOSTHo => ResourceManager.GetString("AWrl6KfaEBfqOSTHo", Culture);
        internal static string A3I7YCA3tXbVS7r5Con => ResourceManager.GetString("A3I7YCA3tXbVS7r5Con", Culture);
        internal static string A8qWUvygS35WKtw07Nc => ResourceManager.GetString("A8qWUvygS35WKtw07Nc", Culture);
        internal static string AuKUxBh8GGErIuAEORg => ResourceManager.GetString("AuKUxBh8GGErIuAEORg", Culture);
        internal static string ACKt7LprwtRAE0Qkw1S => ResourceManager.GetString("ACKt7LprwtRAE0Qkw1S", Culture);
        internal static string AEyaueaPlzO6jeEHITd => ResourceManager.GetString("AEyaueaPlzO6jeEHITd", Culture);
        internal static string AmxkpsSli6KVfnBiraf => ResourceManager.GetString("AmxkpsSli6KVfnBiraf", Culture);
        internal static string A4Y1s36ShGxpkBkHXpg => ResourceManager.GetString("A4Y1s36ShGxpkBkHXpg", Culture);
        internal static string AE4CM6GR8cLhAThmQ5P => ResourceManager.GetString("AE4CM6GR8cLhAThmQ5P", Culture);
        internal static string APGEKILMaCgbs2Wwb6f => ResourceManager.GetString("APGEKILMaCgbs2Wwb6f", Culture);
        internal static string A9FFLJQ1mjUYccqP0cz => ResourceManager.GetString("A9FFLJQ1mjUYccqP0cz", Culture);
        internal static string A7SmJVg3R17pJQYwC4w => ResourceManager.GetString("A7SmJVg3R17pJQYwC4w", Culture);
        internal static string A9t9xe7LpVuZNHlYCFK => ResourceManager.GetString("A9t9xe7LpVuZNHlYCFK", Culture);
        internal static string AAGAZOCMX88b9NFNs6d => ResourceManager.GetString("AAGAZOCMX88b9NFNs6d", Culture);
        internal static string AGzdmViSAQaaCKtYrm8 => ResourceManager.GetString("AGzdmViSAQaaCKtYrm8", Culture);
        internal static string AVPqkdlI7l7DmYQUuw0 => ResourceManager.GetString("AVPqkdlI7l7DmYQUuw0", Culture);
        internal static string A6JaZBp0k5rdBtLwW0V => ResourceManager.GetString("A6JaZBp0k5rdBtLwW0V", Culture);
        internal static string AnbGBDHkkuAhiGKUHuS => ResourceManager.GetString("AnbGBDHkkuAhiGKUHuS", Culture);
        internal static string Ac8FZinyBkKqUtwwz2x => ResourceManager.GetString("Ac8FZinyBkKqUtwwz2x", Culture);
        internal static string AGS13BGExpW => ResourceManager.GetString("AGS13BGExpW", Culture);
        internal static string Aw4EoczB9kr8s9ondJo => ResourceManager.GetString("Aw4EoczB9kr8s9ondJo", Culture);
        internal static string A480Ngwn6chZw9SIM6L => ResourceManager.GetString("A480Ngwn6chZw9SIM6L", Culture);
        internal static string AWaLoeC11xUcXfWLZIA => ResourceManager.GetString("AWaLoeC11xUcXfWLZIA", Culture);
        internal static string AwEKazRCB2fMcQQe756 => ResourceManager.GetString("AwEKazRCB2fMcQQe756", Culture);
        internal static string A25DaCORiYwpeD2roFy => ResourceManager.GetString("A25DaCORiYwpeD2roFy", Culture);
        internal static string AHXVvQaGkJkcT8TUD3b => ResourceManager.GetString("AHXVvQaGkJkcT8TUD3b", Culture);
        internal static string A1dKVE58GrnnZ14EPyi => ResourceManager.GetString("A1dKVE58GrnnZ14EPyi", Culture);
        internal static string ALL4Fmgmub8djzRuLWe => ResourceManager.GetString("ALL4Fmgmub8djzRuLWe", Culture);
        internal static string A9GN1awNCpNHTAGTcga => ResourceManager.GetString("A9GN1awNCpNHTAGTcga", Culture);
        internal static string Abf4nM76DyM6poEd7Uz => ResourceManager.GetString("Abf4nM76DyM6poEd7Uz", Culture);
        internal static string FinalizeDateParameter => ResourceManager.GetString("FinalizeDateParameter", Culture);
        internal static string ASN5lnmbsRcHYGjhtMh => ResourceManager.GetString("ASN5lnmbsRcHYGjhtMh", Culture);
        internal static string ANp2pvyynd3YIkgResQ => ResourceManager.GetString("ANp2pvyynd3YIkgResQ", Culture);
        internal static string A8KzvCppC8YNzMhaxej => ResourceManager.GetString("A8KzvCppC8YNzMhaxej", Culture);
        internal static string As5WzJGQ4XBiSfhtTAY => ResourceManager.GetString("As5WzJGQ4XBiSfhtTAY", Culture);
        internal static string AFluiC05fABU9Ms7ylG => ResourceManager.GetString("AFluiC05fABU9Ms7ylG", Culture);
        internal static string AdvlUB8O7j8twQknaM2 => ResourceManager.GetString("AdvlUB8O7j8twQknaM2", Culture);
        internal static string AIUqsLO0nRfXqzeU7bX => ResourceManager.GetString("AIUqsLO0nRfXqzeU7bX", Culture);
        internal static string AhpiuzD3T4rcEva7S2v => ResourceManager.GetString("AhpiuzD3T4rcEva7S2v", Culture);
        internal static string A7ZSl9liNyImQ4BVkio => ResourceManager.GetString("A7ZSl9liNyImQ4BVkio", Culture);
        internal static string A4Uko9lBPe2eROkypEg => ResourceManager.GetString("A4Uko9lBPe2eROkypEg", Culture);
        internal static string AbPqu33rUoe4aXqE8xU => ResourceManager.GetString("AbPqu33rUoe4aXqE8xU", Culture);
        internal static string A8CyRxAN7ZqwWo7VNE2 => ResourceManager.GetString("A8CyRxAN7ZqwWo7VNE2", Culture);
        internal static string AHcfpk9q1HK2PWucw3x => ResourceManager.GetString("AHcfpk9q1HK2PWucw3x", Culture);
        internal static string AJhjUhgi08zyr75F954 => ResourceManager.GetString("AJhjUhgi08zyr75F954", Culture);
        internal static string AgAy8Xum57hHU12BTPw => ResourceManager.GetString("AgAy8Xum57hHU12BTPw", Culture);
        internal static string AYxVNsr2agPimdE7wmB => ResourceManager.GetString("AYxVNsr2agPimdE7wmB", Culture);
    }
}
