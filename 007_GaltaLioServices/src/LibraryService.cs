/*
 * Stateless class that declares nothing beyond an empty parameterless constructor.
 */
using GaltaLio.Models;

namespace GaltaLio.Services
{
    public class LibraryService : ILibraryService
    {
        public LibraryService()
        {
        }

    }
}
