using AlneDex.Models;
using Microsoft.AspNet.Identity;

namespace AlneDex
{
    /// <summary>The user manager that ApplicationOAuthProvider takes from the OWIN context.</summary>
    public class ApplicationUserManager : UserManager<ApplicationUser>
    {
        public ApplicationUserManager(IUserStore<ApplicationUser> store) : base(store)
        {
        }
    }
}
