namespace GaltaLio.Services
{
    public interface ILibraryService
    {
    }
}
