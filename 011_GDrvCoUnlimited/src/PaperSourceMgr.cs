/*
 * Brings a ticket from a chosen paper source to transport position 0 of the Co460 device, which it
 * reaches through the driver. GetTicket first resets the coding options and the source position,
 * then dispatches on the source. STANDARD does nothing. Leporello sources either transport
 * directly or, in optimized batches, only record options for the caller. Other sources transport
 * from a single position or from a chain of stackers. A three-entry empty-flag array persists
 * across calls, so chained requests skip stackers that ran out earlier. Callers read CodingOptions
 * and SourcePosition after GetTicket returns.
 */
namespace GDrvCoUnlimited
{
	using System;
	using GDevice;
	using TorvoZo.Oss.Devices;
	using Co460 = TorvoZo.Oss.Devices.Co460;

	internal class PaperSourceMgr
	{
		#region members
		//
		// Members
		//

		private bool[] _isStackerEmpty;
		/// <summary>
		/// Co460 is fetched from the driver on every access rather than cached here.
		/// </summary>
		private GGDrvCoUnlimited _driver;
		#endregion

		//
		// Properties
		//

		#region properties

		private Co460 co460
		{
			get { return _driver.co460; }
		}

		#endregion

		private void ResetStackerEmpty()
		{
			// Clearing sets every stacker back to not empty.
			Array.Clear(_isStackerEmpty, 0, _isStackerEmpty.Length);
		}

		/// <summary>
		/// When false, an optimized leporello batch always gets OptionNoPositioning.
		/// </summary>
		private bool _batchCut;

		/// <summary>
		/// Maps the three stacker positions 7, 8 and 9 to indices 0 to 2 of _isStackerEmpty. Every
		/// other position gives -1.
		/// </summary>
		private static int  GetStackerIndex(Co460.TransportPosition pos)
		{
			switch (pos)
			{
				case Co460.TransportPosition.Position_7: // stacker1
					return 0;
				case Co460.TransportPosition.Position_8: // stacker2
					return 1;
				case Co460.TransportPosition.Position_9: // stacker3
					return 2;
				default:
					return -1;
			}
		}
		private bool IsStackerEmpty(Co460.TransportPosition tpos)
		{

			// Only stacker positions may be passed here; -1 from GetStackerIndex would throw
			// IndexOutOfRangeException.
			return _isStackerEmpty[GetStackerIndex(tpos)];
	
		}

		private void SetStackerEmpty(Co460.TransportPosition tpos, bool state)
		{
			_isStackerEmpty[GetStackerIndex(tpos)] = state;
		}


		// ctor
		public PaperSourceMgr(GGDrvCoUnlimited driver, bool batchCut)
		{
			_driver = driver;
			// One flag per stacker position 7 to 9, all starting as not empty.
			_isStackerEmpty = new bool[3];
			_batchCut = batchCut;
		}

		// Coding options determined by the last call to GetTicket
		private Co460.CodingOptions _codingOptions;
		public Co460.CodingOptions CodingOptions
		{
			get { return _codingOptions; }
		}


		/// <summary>
		/// Set only by the optimized leporello path; on every other path it remains Position_0 from
		/// the reset.
		/// </summary>
		private Co460.TransportPosition _sourcePosition;
		public Co460.TransportPosition SourcePosition
		{
			get { return _sourcePosition; }
		}

		// Called at the start of GetTicket()
		public void ResetCodingOptionsAndSourcePosition()
		{
			_codingOptions = Co460.CodingOptions.OptionNone;
			_sourcePosition = Co460.TransportPosition.Position_0;
		}

		public void GetTicket(GDeclaration.EPaperSource paperSource, int batchNumOrder, int batchQuantity, bool optimizeLeporelloBatch)
		{
			ResetCodingOptionsAndSourcePosition();

			switch (paperSource)
			{
				case GDeclaration.EPaperSource.STANDARD:
					// No transport takes place, and the options stay at their reset values.
					return;
				case GDeclaration.EPaperSource.LEPORELLO1:
				case GDeclaration.EPaperSource.LEPORELLO2:
				case GDeclaration.EPaperSource.LEPORELLO_MV:
				case GDeclaration.EPaperSource.CO_LEPORELLO:
					GetTicketLeporello(paperSource, batchNumOrder, batchQuantity, optimizeLeporelloBatch);
					break;

				default:
					// If the ticket is already in read position, don't touch it
					if (Co460.CardPositions.IsTicketInReadPosition(co460.GetCardPositions()))
						return;

					// A non-null chain takes priority; a null result falls through to the
					// single-position mapping.
					Co460.TransportPosition[] chaintpos = GetChainedStacks(paperSource);
					if (chaintpos != null)
					{
						GetTicketChainedStacks(chaintpos, Co460.TransportOptions.Option_0);
						break;
					}
					// A source with no mapping yields NotDefined, which is passed to Transport
					// unchanged.
					Co460.TransportPosition tpos = SimplePaperSourceToCoder(paperSource);
					if (tpos == Co460.TransportPosition.Position_2) // front
						GetTicketFromFront();
					else
						co460.Transport(tpos, Co460.TransportPosition.Position_0, Co460.TransportOptions.Option_0);
					break;
			}

		}
		private void GetTicketLeporello(GDeclaration.EPaperSource paperSource,
			int batchNumOrder, int batchQuantity, bool optimizeLeporelloBatch)
		{
			Co460.CardPositions cpos = co460.GetCardPositions();		

			// Both checks use the single card-position snapshot taken above, so they agree with
			// each other.
			bool inLeporelloPos1 = Co460.CardPositions.IsTicketInLeporello1Position(cpos);
			bool inLeporelloPos2 = Co460.CardPositions.IsTicketInLeporello2Position(cpos);

			// Remaining ticket count
			int countTickets = batchQuantity - batchNumOrder;

			Co460.TransportPosition tpos;
			// LEPORELLO_MV uses position 12 only when the ticket already sits in the leporello 2
			// position; in every other case it uses 11.
			if (paperSource == GDeclaration.EPaperSource.LEPORELLO_MV)
			{
				if (inLeporelloPos1) // pos 11
				{
					tpos = Co460.TransportPosition.Position_11;
				}
				else if (inLeporelloPos2) // pos 12
				{
					tpos = Co460.TransportPosition.Position_12;
				}
				else
				{
					tpos = Co460.TransportPosition.Position_11;
				}
			}
			else
			{
				tpos = SimplePaperSourceToCoder(paperSource);
			}

			// On this path nothing is transported; only _sourcePosition and _codingOptions are
			// set, for the caller to use.
			if (optimizeLeporelloBatch
				&& PrinterSource.IsPrinterSourcePaper(paperSource))
			{
				_sourcePosition = tpos;

				// This check comes first, so a single-ticket batch or a run without batch cut
				// never reaches the count-based cases.
				if (!_batchCut || batchQuantity == 1)
				{
					_codingOptions = Co460.CodingOptions.OptionNoPositioning;
					return;
				}
				if (countTickets >= 2)
				{
					_codingOptions = Co460.CodingOptions.OptionNone;
					return;
				}
				if (countTickets == 1)
				{
					_codingOptions = Co460.CodingOptions.OptionSkipAndCut0;
					return;
				}
				else
				{
					// Reached when countTickets is zero or negative.
					if (Co460.CardPositions.IsTicketInReadPosition(cpos))
					{
						_codingOptions = Co460.CodingOptions.OptionNone;
						return;
					}

					_codingOptions = Co460.CodingOptions.OptionNoPositioning;
					return;
				}
			}

			// Direct leporello transport uses Option_1, whereas the other sources use Option_0.
			co460.Transport(tpos, Co460.TransportPosition.Position_0, Co460.TransportOptions.Option_1);
		}

		private void GetTicketFromFront()
		{
			co460.Transport(Co460.TransportPosition.Position_2, Co460.TransportPosition.Position_0, Co460.TransportOptions.Option_0);
		}

		private void GetTicketChainedStacks(Co460.TransportPosition[] chaintpos, Co460.TransportOptions optTransport)
		{
			// Example with chain {7, 8, 9} and no flags set: the loop starts at index 0. A
			// PAPER_OUT from 7 flags it and moves to 8, and another from 8 moves to 9. A PAPER_OUT
			// from 9 wraps to index 0, which equals the start, so all flags are cleared and the
			// error is rethrown. Any other device error is rethrown at once. A success leaves
			// earlier flags set, so later calls begin at the stacker that worked.
			int startPos = FindFirstNonEmptyStacker(chaintpos);
			int pos = startPos;
			while (true)
			{
				Co460.TransportPosition tChainPos = chaintpos[pos];
				try
				{
					co460.Transport(tChainPos, Co460.TransportPosition.Position_0, optTransport);
					break;
				}
				catch (DeviceException ex)
				{
					if (ex.Error == DeviceErrorCode.PAPER_OUT)
					{
						SetStackerEmpty(tChainPos, true);
						pos = (pos + 1) % chaintpos.Length;
						if (pos == startPos)
						{
							// all stackers now empty
							// reset the flags, in case an operator reloads paper
							ResetStackerEmpty();
							throw ex;
						}
					}
					else
						throw ex;
				}
			}
		}

		private int FindFirstNonEmptyStacker(Co460.TransportPosition[] chaintpos)
		{
			for (int i=0; i < chaintpos.Length; i++)
			{
				Co460.TransportPosition tChainPos = chaintpos[i];
				if (!IsStackerEmpty(tChainPos))
				{
					return i;
				}
			}
			// still all empty, we try anyway
			return 0;
		}

		/// <summary>
		/// Public and static, so it can be used without an instance. STACK1, STACKERALLBACK,
		/// SAFEBUFFER and BAG all map to Position_7, and sources that are not listed map to
		/// NotDefined.
		/// </summary>
		public static Co460.TransportPosition SimplePaperSourceToCoder(GDeclaration.EPaperSource paperSource)
		{
			switch(paperSource)
			{
				case GDeclaration.EPaperSource.STACK1: return Co460.TransportPosition.Position_7;
				case GDeclaration.EPaperSource.STACK2: return Co460.TransportPosition.Position_8;
				case GDeclaration.EPaperSource.STACK3: return Co460.TransportPosition.Position_9;
				case GDeclaration.EPaperSource.STACKERALLBACK: return Co460.TransportPosition.Position_7;
				case GDeclaration.EPaperSource.FRONTSTACKER: return Co460.TransportPosition.Position_2;
				case GDeclaration.EPaperSource.SAFEBUFFER: return Co460.TransportPosition.Position_7;
				case GDeclaration.EPaperSource.STACKERREJECT1: return Co460.TransportPosition.Position_8;
				case GDeclaration.EPaperSource.STACKERREJECT2: return Co460.TransportPosition.Position_9;
				case GDeclaration.EPaperSource.BAG: return Co460.TransportPosition.Position_7;
				case GDeclaration.EPaperSource.FRONT: return Co460.TransportPosition.Position_2;
				case GDeclaration.EPaperSource.LEPORELLO1: return Co460.TransportPosition.Position_11;
				case GDeclaration.EPaperSource.LEPORELLO2: return Co460.TransportPosition.Position_12;
				case GDeclaration.EPaperSource.CO_LEPORELLO: return Co460.TransportPosition.Position_11;
				default:
					return Co460.TransportPosition.NotDefined;
			}
		}

		/// <summary>
		/// The array order sets the order in which stackers are tried and rotated. ALLSTACK and
		/// STACKERREJECT chain two stackers; the other two sources chain all three. A new array is
		/// returned on each call.
		/// </summary>
		private static Co460.TransportPosition[] GetChainedStacks(GDeclaration.EPaperSource paperSource)
		{
			switch (paperSource)
			{
				case GDeclaration.EPaperSource.ALLSTACK:
				case GDeclaration.EPaperSource.STACKERREJECT:
					return new Co460.TransportPosition[] { Co460.TransportPosition.Position_7, Co460.TransportPosition.Position_8 };
				case GDeclaration.EPaperSource.STACKERREJECTALL:
				case GDeclaration.EPaperSource.CO_STACKERALLBACK:
					return new Co460.TransportPosition[] { Co460.TransportPosition.Position_7, Co460.TransportPosition.Position_8, Co460.TransportPosition.Position_9 };
				default:
					return null;
			}
		}
	}
}
