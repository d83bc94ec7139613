Option Strict Off
Option Explicit On
''' <summary>
''' Func is late-bound and must offer Evaluate(x) that returns the integrand value as a Double.
''' </summary>
Class Romberg
' A useful instance of Romberg integration is when using the stored
' functional form of a series expansion.  One calls trapzd repeatedly,
' waiting until medium-order-integration reports convergence.
' ******************************************************************
'   CALL       TRAMED ( FUNCT,A,B, SS, ITERS, CONV)
' PURPOSE:
'     THIS SUBROUTINE USES ROMBERG INTEGRATION TO COMPUTE AN APPROXIMATE
'     VALUE FOR THE INTEGRAL OF FUNCT BETWEEN ENDPOINTS A*** AND B***.
'     uses trapezoidal rule
'     convergence defined by EPS ** CONV
' compare to NRM p 141-142 polint until change is less than the convergence
' various orders allow successive refinement of step size
' ***************************************************************
'   CALL DERIV(FUNCT, X, GTEMP,HI)
' COMMENTS:
'   THE VALUE OF AN APPROXIMATION TO THE DERIVATIVE AT THE POINT X ***
'   IS COMPUTED AND RETURNED AS THE VALUE OF THE SUBROUTINE DERIV.
'   THIS SUBROUTINE USES FORSYTHE'S METHOD OF THE A LA CARTE PROGRAMS.
'     HI IS THE ORIGIN OF STEP SIZE
' ***************************************************************
  ' Step decreases from  HI to  _ "inf" but more than 20 tests narrow it down
  ' ***************************************************************

  'EPS:= relative error which result is allowed to differ from true answer
'Defined to be "accurate enough"
  'trapzd takes the result from the previous order of refinement of the
'  step size
  ' allows order of refinement without wasted evaluations
  Public EPS As Double
Private Sub Class_Initialize_Renamed()
EPS = 10 ^ -5
End Sub
Public Sub New()
MyBase.New()
Class_Initialize_Renamed()
End Sub
  ''' <summary>
  ''' Compares late-bound Objects; here it only ever receives integers.
  ''' </summary>
  Private Function Min(ByRef A As Object, ByRef B As Object) As Object
      'returns minimum
      Min = IIf(A <= B, A, B)
  End Function
  Public Function Evaluate(ByRef Func As Object, ByRef A As Double, ByRef B As Double, ByRef ss As Double) As Boolean
      Dim DEL As Double
Dim I, J As Integer
Dim H() As Double
Dim RES() As Double
      Dim CONV As Boolean

      ' Romberg integration on the interval (*** A,*** B).  FUNCT ***is the
      '  name of the function.  EPS is the input error limit.
'  trapzd, polint, min
ReDim H(5)
ReDim RES(5)
      CONV = True
      ' H is the squared step relative to the first stage. Halving the step divides h^2 by 4,
      ' hence the factor 0.25.
      H(1) = 1
      For I = 1 To 20
          ' trapzd refines the value already in its slot, so that slot must hold the previous
          ' stage's estimate. The copy and shift below ensure this.
          trapzd(Func, A, B, RES(Min(I, 5)), I)
          If I < 5 Then
              RES(I + 1) = RES(I)
              H(I + 1) = 0.25 * H(I)
          Else
              ' Extrapolates the five latest estimates to zero step; DEL is the last correction
              ' and serves as the error estimate.
              polint(H, RES, 5, 0, ss, DEL)
              ' Relative test; EPS=1e-5 with ss=2 accepts |DEL| <= 2e-5. When ss is 0, DEL must
              ' also be exactly 0.
              If Math.Abs(DEL) <= EPS * Math.Abs(ss) Then
                  GoTo EvalEnd
              End If
              For J = 1 To 4
                  RES(J) = RES(J + 1)
                  H(J) = H(J + 1)
              Next J
              H(5) = 0.25 * H(5)
          End If
      Next I
      ' After 20 stages without passing the test, the result is False and ss holds the last
      ' extrapolation.
      CONV = False
EvalEnd:
      Evaluate = CONV
  End Function

  Private Sub polint(ByRef xa() As Double, ByRef ya() As Double, ByRef n As Integer, ByRef X As Double, ByRef y As Double, ByRef dy As Double)
      ' Subroutine for evaluating the polynomial interpolation.
      ' Given the D,MATRIC  value of n,xa and ya, this procedure
      ' returns a value y, and an error estimate dy . if p(x) is th
      ' polynomial of degree N-1, such that p (xa(I) = ya, for I=1,...,n
      ' then the returned value is y = p(x).
      '
      Dim NS, M, I As Integer
      Dim DEL, HO1, W, DEN, HP1 As Double
      Dim C(), Df() As Double
      ' Sized for up to 10 points; Evaluate passes 5.
      ReDim C(10), Df(10)
      NS = 1
      HO1 = Math.Abs(X - xa(1))
      For I = 1 To n
          ' find index NS of the closest table entry;
          ' initialize C and D };
          ' SEE************************************
          ' NRM CH3 ation 3.2.1
          DEL = System.Math.Abs(X - xa(I))
          If DEL < HO1 Then
              NS = I
              HO1 = DEL
          End If
          C(I) = ya(I)
          Df(I) = ya(I)
      Next I
      y = ya(NS)
      NS = NS - 1
      For M = 1 To n - 1
          For I = 1 To n - M
              ' for each Nation 3 .2.3
              HP1 = xa(I) - X
              ' column of the tableud by linsolv, see Nr b
              HO1 = xa(I + M) - X
              'update the C's and D's
              ' *****************************
              W = C(I + 1) - Df(I)
              DEN = HP1 - HO1
              ' if two of the xa's are identical,
              ' DEN = 0
              If DEN = 0 Then GoTo XesIdenti
              DEN = W / DEN
              Df(I) = HO1 * DEN
              C(I) = HP1 * DEN
          Next I
          ' after each column in table is formed
          'the deviation is stored in dy
          ' this is followed by the correction to the answer "near the middle"
          ' if ns < middle, use length of row
          If 2 * NS < n - M Then
              '  If ns closest to the bottom; n
              ' if ns < middle, use length of r
              dy = C(NS + 1)
          Else
              ' ns closest to the bottom; next cor
              dy = Df(NS)
              NS = NS - 1
          End If
          ' update y and return
          'add the deviation to the current y
          y = y + dy
      Next M
      ' always reached when M = n
Exit Sub
XesIdenti:
  End Sub
  Public Sub trapzd(ByRef Func As Object, ByRef A As Double, ByRef B As Double, ByRef s As Double, ByRef n As Integer)
      ' This routine computes the nth stage of refinement of Nation from
      ' The first call (with n = 1 ) gives the appr
      ' the trapezoidal rule; i Nation Funct Tim N
      ' calls $returns progressively
      ' more accurate estimates to the integral by successive calls (with n
      ' "= ",2,3,...1
      ' The value of s and function values for s and 4 are calculated here
      Dim x, del As Double
      Dim tnm, sum As Double
      Dim It, j As Integer
      '
      If n = 1 Then
          ' Stage 1 is a single trapezoid over both endpoints; later stages need s to still hold
          ' this result.
          s = 0.5 * (B - A) * (Func.Evaluate(A) + Func.Evaluate(B))
      Else
          ' given the value of s at f the integration,
	' hen number of addpoints are
          ' tripled to evaluate the
          ' integral at n stage s stage.
          ' In all puts,
          ' doubled to evaluate
          ' the integral at the next stage.
          It = 2 ^ (n - 2) 'It lends itself to variable
	' Stage n adds 2^(n-2) new points at the midpoints of the previous intervals: stage 2
	' adds 1, stage 3 adds 2.
	tnm = It
	del = (B - A) / tnm ' of spacing next stage.
	x = A + 0.5 * del
	sum = 0
	For j = 1 To It
		sum = sum + Func.Evaluate(x) ' This replaces s by its r
		x = x + del 'fined value in s.
	Next j
	' Averages the previous estimate with the midpoint sum. This is the trapezoid rule at
	' half the step without re-evaluating old points.
	s = 0.5 * (s + (B - A) * sum / tnm)
End If

End Sub
End Class
