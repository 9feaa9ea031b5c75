/*
 * Two-call contract to show and hide a waiter.
 */
namespace renralin.core.Contracts
{
    public interface IAbxWaiterHost
    {
        void ShowWaiter();

        void HideWaiter();
    }
}
