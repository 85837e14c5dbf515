/*
 * Adds a set of designer adorners to the behavior service only while one control is selected, and
 * removes them when it is deselected. Adorners are collected with AddAdorner. The constructor
 * subscribes to the selection service, and each selection change compares the control's state with
 * the pAdornersAdded flag, so adorners are attached or detached only on a change of state. Dispose
 * unsubscribes and detaches any adorners still shown.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design.Behavior;

namespace DorteRix.Controls.Bars
{
	internal class AdornerSwitch : IDisposable
	{
		private Control pControl;

		private List<Adorner> pAdorners;

		private ISelectionService pSelectionService;

		private BehaviorService pBehaviourService;

		/// <summary>
		/// True while the adorners sit in the behavior service; it keeps repeated selection events
		/// from adding them twice.
		/// </summary>
		private bool pAdornersAdded;

		public AdornerSwitch(Control control, ISelectionService selectionService, BehaviorService behaviourService)
		{
			this.pSelectionService = selectionService;
			this.pBehaviourService = behaviourService;
			this.pControl = control;
			this.pAdorners = new List<Adorner>();
			this.pSelectionService.SelectionChanged += new EventHandler(this.OnSelectionChanged);
		}

		public void AddAdorner(Adorner adorner)
		{
			this.pAdorners.Add(adorner);
		}

		private void AttachAdornersToBehaviourService()
		{
			foreach (Adorner pAdorner in this.pAdorners)
			{
				this.pBehaviourService.Adorners.Add(pAdorner);
			}
		}

		private void DetachAdornersFromBehaviourService()
		{
			foreach (Adorner pAdorner in this.pAdorners)
			{
				this.pBehaviourService.Adorners.Remove(pAdorner);
			}
		}

		public void Dispose()
		{
			try
			{
				this.pSelectionService.SelectionChanged -= new EventHandler(this.OnSelectionChanged);
				if (this.pAdornersAdded)
				{
					this.DetachAdornersFromBehaviourService();
				}
				this.pAdorners.Clear();
				this.pAdorners = null;
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		private void OnSelectionChanged(object sender, EventArgs args)
		{
			if (this.pSelectionService.GetComponentSelected(this.pControl))
			{
				if (!this.pAdornersAdded)
				{
					this.pAdornersAdded = true;
					this.AttachAdornersToBehaviourService();
					return;
				}
			}
			else if (this.pAdornersAdded)
			{
				this.pAdornersAdded = false;
				this.DetachAdornersFromBehaviourService();
			}
		}
	}
}
