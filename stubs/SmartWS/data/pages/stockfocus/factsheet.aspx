<html>
<head><title>Fact Sheet {symbol}</title></head>
<body>
<h1>Fact Sheet: {symbol}</h1>
<p>The company at a glance.</p>
<table>
{factsheet}</table>
</body>
</html>
