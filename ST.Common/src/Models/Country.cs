/*
 * Plain mutable record of a country's name, title, code and two image URIs, unvalidated.
 */
namespace ST.Common.Models
{
    public class Country
    {
        public string ImageURI { get; set; }
        public string Name { get; set; }
        public string SmallImageURI { get; set; }
        public string Title { get; set; }
        public string code { get; set; }
    }
}
