<html>
<head><title>Annual Registration Statement {symbol}</title></head>
<body>
<h1>Annual Registration Statement (Form 56-1): {symbol}</h1>
<p>The company and its yearly results (million baht).</p>
<table>
{statement}</table>
</body>
</html>
