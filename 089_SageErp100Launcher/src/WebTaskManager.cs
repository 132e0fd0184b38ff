/*
 * Keeps a list of web tasks in the same order as the pages of a DevExpress tab control, and opens,
 * reloads, closes and reorders those tabs. Navigate creates a task, appends it, selects its page
 * and then navigates it. Close and Reload unhook SelectedPageChanged while they change the list,
 * then run the handler once by hand. Each selection hands out a rising focus number, which lets a
 * closed tab give way to the most recently used one. Dragging a tab swaps pages, and afterwards
 * the task list is rebuilt from tab order.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraTab;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.CoreWebView;

namespace Sage.Erp100.Launcher
{
    public class WebTaskManager : IWebTaskManager
    {
        /// <summary>
        /// Each tab page carries its IWebTask in Tag; the launcher supplies web config, home page
        /// and logger.
        /// </summary>
        private readonly XtraTabControl _control;
        private readonly ILauncher _launcher;

        // This is a list of IWebTasks that is parallel to the order in the Tab Control
        private readonly List<IWebTask> _webTasks = new List<IWebTask>();

        /// <summary>
        /// Drag threshold box around the last left-button press on a non-button area; while it is
        /// Rectangle.Empty, OnMouseMove never starts a drag.
        /// </summary>
        private Rectangle _dragRect;
        /// <summary>
        /// Set by Shutdown and never cleared here; read through IsShuttingDown.
        /// </summary>
        private bool _isShuttingDown;
        /// <summary>
        /// Next focus number to hand out; it rises on every selection and ReIndexFocus resets it to
        /// the task count.
        /// </summary>
        private int _focusIndex;

        public WebTaskManager(ILauncher launcher, XtraTabControl control)
        {
            if (launcher == null)
            {
                throw new ArgumentNullException("launcher");
            }
            if (control == null)
            {
                throw new ArgumentNullException("control");
            }
            _launcher = launcher;
            _control = control;

            // Force the TabControl to be non-Image-based
            _control.PageImagePosition = TabPageImagePosition.None;

            // These handlers stay attached for the manager's life, except SelectedPageChanged,
            // which Close and Reload detach for a while.
            _control.DragOver += OnDragOver;
            _control.MouseDown += OnMouseDown;
            _control.MouseMove += OnMouseMove;
            _control.ClientSizeChanged += OnClientSizeChanged;
            _control.SelectedPageChanged += OnSelectedPageChanged;
            _dragRect = Rectangle.Empty;

            // Guarantee calculation of the correct page width when
            // the first page is created
            CalculateTabPageWidth(1);
        }

        #region Helper methods

        // Uses the task information to update the state of the forward and back buttons in
        // the UI
        public void SetControlState(bool canGoBack, bool canGoForward)
        {
            // Expects at least two custom header buttons: index 0 is back and index 1 is forward,
            // which matches OnMouseDown passing true for index 1.
            _control.CustomHeaderButtons[0].Enabled = canGoBack;
            _control.CustomHeaderButtons[1].Enabled = canGoForward;
        }

        // Sets the images for the back and forward buttons
        public void SetCustomImages()
        {
            var backIndex = ImageUtils.SmallImageIndex("back");
            var forwardIndex = ImageUtils.SmallImageIndex("forward");

            _control.CustomHeaderButtons[0].Image = ImageUtils.GetImage(backIndex, true);
            _control.CustomHeaderButtons[1].Image = ImageUtils.GetImage(forwardIndex, true);
        }

        // Updates the close button state when one and only one tab is present.
        private void UpdateButtonState()
        {
            // Counts tasks, not pages: with one task every close button is hidden, so the last tab
            // cannot be closed from its header; two tasks show them again.
            var visible = _webTasks.Count > 1 ? DevExpress.Utils.DefaultBoolean.True : DevExpress.Utils.DefaultBoolean.False;
            foreach (XtraTabPage page in _control.TabPages)
            {
                if (page.ShowCloseButton != visible)
                {
                    page.ShowCloseButton = visible;
                }
            }
        }

        // Find the index of the given tab, -1 if the tab is null.
        private int FindIndex(XtraTabPage page)
        {
            // IndexOf also yields -1 for a page that is not in this control.
            return page == null ? -1 : _control.TabPages.IndexOf(page);
        }

        private void CalcRectDragBox(int x, int y)
        {
            // Holds the full system drag size; subtracting half of it centres the box on the press
            // point, e.g. size 4x4 at (100,50) gives a box from (98,48).
            var halfDragBox = SystemInformation.DragSize; //box around the click point
            _dragRect = new Rectangle(new Point(x - halfDragBox.Width / 2, y - halfDragBox.Height / 2), halfDragBox);
        }

        private void ChangeFocus()
        {
            // The highest FocusIndex is the most recently selected task still in the list; Close
            // removes the closing task first, so it is never picked. With no tasks left the
            // selection is unchanged.
            var task = _webTasks.OrderByDescending(t => t.FocusIndex).FirstOrDefault();
            if (task == null)
            {
                return;
            }
            _control.SelectedTabPage = task.Page;
        }

        #endregion Helper methods

        #region Event handling

        private void OnDragOver(object sender, DragEventArgs e)
        {
            // Starts as None, so the cursor shows no-drop unless it is over a page header and the
            // data carries an XtraTabPage.
            e.Effect = DragDropEffects.None;
            // Drag coordinates are in screen space and must be converted before hit testing.
            var target = _control.CalcHitInfo(_control.PointToClient(new Point(e.X, e.Y))).Page;

            if (target == null || !e.Data.GetDataPresent(typeof(XtraTabPage)))
            {
                return;
            }
            e.Effect = DragDropEffects.Move;
            var source = (XtraTabPage)e.Data.GetData(typeof(XtraTabPage));
            // Prevent self-moves.
            var sourceIndex = FindIndex(source);
            var targetIndex = FindIndex(target);
            // Hovering over the dragged page's own header leaves the order alone.
            if(sourceIndex == targetIndex)
            {
                return;
            }

            // Both pages are held by reference because the first Move can shift the indexes the
            // second relies on; _webTasks is not touched here and is rebuilt after the drop.
            var sourceRetained = _control.TabPages[sourceIndex];
            var targetRetained = _control.TabPages[targetIndex];
            // Change the order of pages;
            _control.TabPages.Move(targetIndex, sourceRetained);
            _control.TabPages.Move(sourceIndex, targetRetained);
            // Select a source page, as it is dragged.
            _control.SelectedTabPage = sourceRetained;
        }
        private void OnMouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left)
            {
                return;
            }
            if (_control.TabPages.Count == 0)
            {
                return;
            }
            var hInfo = _control.CalcHitInfo(e.Location);

            if (hInfo == null)
            {
                return;
            }

            // Any left press outside the header buttons arms a possible drag by recording the
            // threshold box.
            if (hInfo.HitTest != DevExpress.XtraTab.ViewInfo.XtraTabHitTest.PageHeaderButtons)
            {
                CalcRectDragBox(e.X, e.Y);
                return;
            }

            var tabControl = (XtraTabControl)sender;
            var tabInfo = tabControl.ViewInfo as DevExpress.XtraTab.ViewInfo.SkinTabControlViewInfo;
            foreach (DevExpress.XtraTab.Buttons.CustomHeaderButton button in tabControl.CustomHeaderButtons)
            {
                // Finds the custom button under the click by its bounds; a click on a disabled
                // button is swallowed.
                if (tabInfo.HeaderInfo.Buttons.GetButtonBounds(button).Contains(e.Location))
                {
                    if (!button.Enabled)
                    {
                        return;
                    }

                    var task = tabControl.SelectedTabPage?.Tag as IWebTask;

                    // Acts on the selected page's task, passing true only for the button at index
                    // 1.
                    task?.Navigate(button.Index == 1);
                    return;
                }
            }
        }

        // Remaps the focus indexes of the WebTasks so that they are contiguous
        private void ReIndexFocus()
        {
            // OrderBy sorts the whole sequence on first enumeration, so renumbering inside the
            // loop does not disturb it; e.g. indexes 3, 7, 9 become 0, 1, 2 and _focusIndex ends
            // at 3.
            var orderedTasks = _webTasks.OrderBy(t => t.FocusIndex);
            _focusIndex = 0;
            foreach (var task in orderedTasks)
            {
                task.FocusIndex = _focusIndex++;
            }
        }

        private void OnMouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left)
            {
                return;
            }
            if (_control.TabPages.Count == 0)
            {
                return;
            }
            // A drag begins only once the pointer leaves the box set at the last press.
            if (_dragRect.Equals(Rectangle.Empty) || _dragRect.Contains(e.X, e.Y))
            {
                return;
            }
            _control.Invalidate();
            try
            {
                //begin dragging
                _control.DoDragDrop(_control.SelectedTabPage, DragDropEffects.Move);

                // DoDragDrop returns only after the drop or cancel, and by then OnDragOver may
                // have moved pages, so the task list is realigned with tab order.
                UpdateTaskOrder();
            }
            finally
            {
                // Re-centres the box on the current point, so another drag needs a fresh threshold
                // crossing.
                CalcRectDragBox(e.X, e.Y);
                _control.Invalidate();
            }
        }

        private void OnClientSizeChanged(object sender, EventArgs e)
        {
            CalculateTabPageWidth(_control.TabPages.Count);
        }

        private void OnSelectedPageChanged(object sender, TabPageChangedEventArgs e)
        {
            // A null event or page, or a Tag that is not a task, disables both buttons.
            var task = e?.Page?.Tag as IWebTask;
            if (task == null)
            {
                SetControlState(false, false);
                return;
            }
            SetControlState(task.CanGoBack, task.CanGoForward);
            // Marks this task as the most recently focused; ReIndexFocus then closes the gaps left
            // by earlier numbers.
            task.FocusIndex = _focusIndex++;
            task.SetFocus();
            ReIndexFocus();
        }

        #endregion Event handling

        #region IWebTaskManager Members

        public IList<string> Addresses
        {
            get
            {
                // Skips NoCache tasks and addresses the web config says not to cache, in list
                // order; home page addresses are then swapped for the local URL.
                var pages = _webTasks.Where(task => !task.NoCache)
                                     .Where(task => _launcher.WebConfig.ShouldCache(task.Address))
                                     .Select(task => task.Address).ToList();
                for (var i = 0; i < pages.Count; i++)
                {
                    if (Launcher.HomePage.IsHomePage(pages[i]))
                    {
                        pages[i] = Launcher.HomePage.LocalUrl;
                    }
                }
                return pages;
            }
        }

        public int Count => _webTasks.Count;
        public ILauncher Launcher => _launcher;

        public void NavigateExternal(string address)
        {
            try
            {
                // Failures are logged and not rethrown.
                WebTask.LaunchExternal(address);
            }
            catch (Exception ex)
            {
                _launcher.Logger.Error("Exception opening the address '" + address + "' in the default browser.", ex);
            }
        }

        public IWebTask Navigate(string address, string postData = null, bool isMerchantPage = false)
        {
            // Both null and empty raise ArgumentNullException, which the Uri overload also reaches
            // on a null Uri.
            if (string.IsNullOrEmpty(address))
            {
                throw new ArgumentNullException("address");
            }
            if (address.IndexOf("://") < 1)
            {
                address = "https://" + address;
            }

            // A home page address is replaced by the remote URL only while the home page reports
            // being online.
            if (Launcher.HomePage.IsHomePage(address) && Launcher.HomePage.IsOnline)
            {
                address = Launcher.HomePage.RemoteUrl;
            }
            //The tab chopping problem, tab width is decided by how many tabs are opened so we need to recalculate it.
            CalculateTabPageWidth(_control.TabPages.Count + 1);
            // Create the new task and add it to the end of the collection
            var webTask = WebTask.Create(this, _launcher.WebConfig.IsLegacyWebView(address));

            // The finally block navigates the task even if adding or selecting it throws; the
            // exception still propagates afterwards.
            try
            {
                _webTasks.Add(webTask);
                // The close header button is offered only when more than one task exists.
                _control.HeaderButtons = _webTasks.Count > 1 ? TabButtons.Close | TabButtons.Next | TabButtons.Prev : TabButtons.Next | TabButtons.Prev;
                _control.SelectedTabPage = webTask.Page;
                webTask.IsMerchantPage = isMerchantPage;
                UpdateButtonState();
            }
            finally
            {
                // Navigate after we have added it to the list, fixes empty image in the taskbar problem.
                webTask.Navigate(address, postData);
            }
            return webTask;
        }

        public IWebTask Navigate(Uri address, string postData = null)
        {
            return Navigate(address?.ToString(), postData);
        }

	    public void Reload(IWebTask task, bool legacy = true)
	    {
		    // Tasks not owned by this manager are ignored.
		    if (!_webTasks.Contains(task))
		    {
			    return;
		    }

		    // Get the information that needs to be retained
		    var address = task.Address;
		    // Address and position are captured before the task is disposed, because the
		    // replacement must reuse them.
		    var index = _control.TabPages.IndexOf(task.Page);

		    WaitCursor.Show();
		    CoreWebViewControls.SafeInvoke(_control, () =>
		    {
			    try
			    {
				    // Without unhooking, each intermediate selection change would renumber focus
				    // and refresh buttons for a half-built state; the handler is invoked once
				    // after the list is consistent.
				    _control.SelectedPageChanged -= OnSelectedPageChanged;
				    try
				    {
					    // Remove the task and close it
					    _webTasks.Remove(task);
					    task.Dispose();

					    // Create a new task and add it back into the collection
					    if (!string.IsNullOrEmpty(address))
					    {
						    task = WebTask.Create(this, legacy);
						    _webTasks.Insert(index, task);
						    // Puts the new page back at the old tab's position, so tab order and
						    // list order stay aligned.
						    _control.TabPages.Move(index, task.Page);

						    // Finally navigate to the given address
						    _control.HeaderButtons = _webTasks.Count > 1 ? TabButtons.Close | TabButtons.Next | TabButtons.Prev : TabButtons.Next | TabButtons.Prev;
						    _control.SelectedTabPage = task.Page;
						    task.Navigate(address);
					    }

					    UpdateButtonState();
				    }
				    finally
				    {
					    _control.SelectedPageChanged += OnSelectedPageChanged;
					    
					    _control.Update();
				    }
				    // A synthetic event with no previous page refreshes the buttons and focus for
				    // whichever page is selected now.
				    OnSelectedPageChanged(_control, new TabPageChangedEventArgs(null, _control.SelectedTabPage));
				    CalculateTabPageWidth(_control.TabPages.Count);
			    }
			    finally
			    {
				    WaitCursor.Hide();
			    }
		    });
    }
        public void CloseAllUserBased()
        {
            // The list is copied first because Close removes entries from _webTasks during the
            // loop.
            CloseTaskList(_webTasks.Where(t => _launcher.WebConfig.IsUserBased(t.Address)).ToList());
        }

        public void CloseAllExcept(IXtraTabPage page)
        {
            if (page == null)
            {
                return;
            }
            CloseTaskList(_webTasks.Where(t => t.Page != page).ToList());
        }

        public void Close(IXtraTabPage page)
        {
            // A null page or a Tag that is not a task does nothing.
            if (((XtraTabPage)page)?.Tag is IWebTask task)
            {
                Close(task);
            }
        }

        private void CloseTaskList(IList<IWebTask> list)
        {
            if (list == null || list.Count == 0)
            {
                return;
            }
            WaitCursor.Show();
            try
            {
                // Window updates are locked during the bulk close and released in finally, so one
                // repaint follows.
                CoreWebViewControls.LockWindowUpdate(_control, true);
                try
                {
                    foreach (var task in list)
                    {
                        Close(task);
                    }
                }
                finally
                {
                    CoreWebViewControls.LockWindowUpdate(_control, false);
                    _control.Invalidate();
                }
            }
            finally
            {
                WaitCursor.Hide();
            }
        }

        public void Close(IWebTask task)
        {
            if (!_webTasks.Contains(task))
            {
                return;
            }
            WaitCursor.Show();
            CoreWebViewControls.SafeInvoke(_control, () =>
            {
                try
                {
                    _control.SelectedPageChanged -= OnSelectedPageChanged;
                    try
                    {
                        // The task is removed before UpdateButtonState and ChangeFocus, so the
                        // count and the focus candidate exclude it; it is disposed last.
                        _webTasks.Remove(task);
                        UpdateButtonState();
                        ChangeFocus();
                        task.Dispose();
                    }
                    finally
                    {
                        _control.SelectedPageChanged += OnSelectedPageChanged;
                        _control.Update();
                    }
                    OnSelectedPageChanged(_control, new TabPageChangedEventArgs(null, _control.SelectedTabPage));
                    CalculateTabPageWidth(_control.TabPages.Count);
                }
                finally
                {
                    WaitCursor.Hide();
                }
            });
        }

        // Resizes the client area tabs to a number that is less than or equal to the given width for all tabs
        private void CalculateTabPageWidth(int pageCount)
        {
            // Zero pages counts as one to avoid dividing by zero. Width 600 with 6 pages gives
            // (600-160-48)/6 = 65; width 1000 with 3 gives 272, clamped to 160; the result always
            // lies in 64..160.
            var numberOfTabs = pageCount == 0 ? 1 : pageCount;
            var width = Math.Max(_control.Width - 160 - pageCount * 8, 160) / numberOfTabs;
            _control.TabPageWidth = Math.Max(Math.Min(Convert.ToInt32(width), 160), 64);
        }
        public void Shutdown()
        {
            WaitCursor.Show();
            try
            {
                // Every task is disposed with window updates locked; any exception is logged
                // rather than thrown.
                _isShuttingDown = true;
                CoreWebViewControls.LockWindowUpdate(_control, true);
                try
                {
                    foreach (var wt in _webTasks)
                    {
                        wt.Dispose();
                    }
                }
                finally
                {
                    // The list is cleared in finally, so it is emptied even when a task's Dispose
                    // throws.
                    _webTasks.Clear();
                    CoreWebViewControls.LockWindowUpdate(_control, false);
                }
                _control.Invalidate();
            }
            catch (Exception e)
            {
                _launcher.Logger.Error("Error in shutdown of the WebTaskManager.", e);
            }
            finally
            {
                WaitCursor.Hide();
            }
        }

        public XtraTabControl TabControl => _control;
        public bool IsShuttingDown => _isShuttingDown;

        private void UpdateTaskOrder()
        {
            _webTasks.Clear();
            // Rebuilds the list from current tab order, skipping pages whose Tag is not a task.
            _webTasks.AddRange(_control.TabPages
                .Where(p => p.Tag is IWebTask)
                .Select(p => p.Tag as IWebTask)
                .ToList()
                );
        }
        #endregion IWebTaskManager Members
    }
}
