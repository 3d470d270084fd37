// Stand-in for MvvmCross's view presenter hook (MvvmCross.Presenters): navigation hands each request to the
// IMvxViewPresenter registered in IoC; a platform (or a test) registers one to show and close views.
using System.Threading.Tasks;
using MvvmCross.ViewModels;

namespace MvvmCross.Presenters
{
    public interface IMvxViewPresenter
    {
        Task<bool> Show(MvxViewModelRequest request);
        Task<bool> Close(IMvxViewModel viewModel);
    }
}
