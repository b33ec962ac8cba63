/*
 * Login credentials posted as JSON: a required company and user name, plus a password.
 */
using System.ComponentModel.DataAnnotations;
using Newtonsoft.Json;

namespace AlneDex.Models
{
    public class MMAuthorization
    {
        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("company")]
        public string Company { get; set; }

        [System.ComponentModel.DataAnnotations.Required]
        [JsonProperty("userName")]
        public string UserName { get; set; }
      
        /// <summary>
        /// MinLength(0) lets a password of any length through, including an empty one.
        /// </summary>
        [JsonProperty("password")]
        [MinLength(0)]
        public string Password { get; set; }
    }   
}
