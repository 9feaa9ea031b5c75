/*
 * Shows and hides waiters, plus one call that hides all of them.
 */
namespace renralin.core.Contracts
{
    public interface IWaitProvider
    {
        void HideAllWaiters();

        void HideWaiter();

        void ShowWaiter();
    }
}
