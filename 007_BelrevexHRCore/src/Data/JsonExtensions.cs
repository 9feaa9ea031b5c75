/*
 * Extension methods that serialize any object to JSON and deserialize a JSON string into a chosen
 * type, through Newtonsoft.Json's JsonConvert.
 */
namespace Belrevex.HR.Core.Data
{
    internal static class JsonExtensions
    {
        internal static string ToJson<TSource>(this TSource source)
        {
            return Newtonsoft.Json.JsonConvert.SerializeObject(source);
        }

        internal static TResult FromJson<TResult>(this string c)
        {

            return Newtonsoft.Json.JsonConvert.DeserializeObject<TResult>(c);
        }
    }
}
