! Busted-call rules, checked against CALL=<band><mode> (band 1-6 = 160-10 m, mode C, S or O).
! Each rule is two lines: the text shown when the rule matches, then the pattern.
! Pattern: :A one letter, :D one digit, :N letter or digit; -X zero or one, +X one or more,
! *X any number of X (X is A, D or N); [...] one of the characters; others match themselves.
! The first rule that matches wins.
Call has no digit
+A=*N
Call has no letter
+D=*N
Q prefixes are not issued to stations
Q*N=*N
