/*
 * Maps a product identifier, marked as the key, to a product name.
 */
using System.ComponentModel.DataAnnotations;

namespace Entities
{
    public class BelmeMexProducts
    {
        [Key]
        public string BelmeMexProductID { get; set; }
        public string ProductName { get; set; }
    }
}
